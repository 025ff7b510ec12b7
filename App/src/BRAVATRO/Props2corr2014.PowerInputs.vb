' Copies the input values from Totals and the cell grid into ColumnOptions and checks each group
' as it goes. ReadPowerInputs fills ColumnOptions in a fixed order: the four proportions, the
' eight strata values, two method codes with their rates and bounds, and finally the alpha and
' confidence settings. On the first failed check it writes a message to _crossTab.FormError, sets
' ErrorFlag to 1 and returns at once. Every field assigned after that check therefore keeps the
' value it had before the call. Each method-code Select depends on the code chosen by the ProcId
' Select just before it.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

    ''' <summary>
    ''' Callers must look at _crossTab.ErrorFlag after this returns. The method only ever sets it to
    ''' 1 on failure and never clears it.
    ''' </summary>
    Private Sub ReadPowerInputs()
        ' Each input value is stored twice, once on ColumnOptions and once on its Proportions
        ' object. The checks below read only the Proportions copy.
        ColumnOptions.Proportion1 = Totals.InputValues.Value1
        ColumnOptions.Proportion2 = Totals.InputValues.Value2
        ColumnOptions.Proportion3 = Totals.InputValues.Value3
        ColumnOptions.Proportion4 = Totals.InputValues.Value4
        ColumnOptions.Proportions.Proportion1 = Totals.InputValues.Value1
        ColumnOptions.Proportions.Proportion2 = Totals.InputValues.Value2
        ColumnOptions.Proportions.Proportion3 = Totals.InputValues.Value3
        ColumnOptions.Proportions.Proportion4 = Totals.InputValues.Value4

        ' Any one negative proportion fails, whatever the others hold.
        If ColumnOptions.Proportions.Proportion1 < 0 Or ColumnOptions.Proportions.Proportion2 < 0 Or ColumnOptions.Proportions.Proportion3 < 0 Or ColumnOptions.Proportions.Proportion4 < 0 Then
            _crossTab.FormError = StringTable2.GetText(894649)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        ' The four proportions must add up to at least 1. For example, 0.2, 0.3, 0.25 and 0.2 sum
        ' to 0.95 and fail, while 0.25 each sums to exactly 1 and passes. There is no upper limit
        ' on the sum.
        If ColumnOptions.Proportions.Proportion1 + ColumnOptions.Proportions.Proportion3 + ColumnOptions.Proportions.Proportion2 + ColumnOptions.Proportions.Proportion4 < 1 Then
            _crossTab.FormError = StringTable2.GetText(894702)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        ' The eight strata come from the consecutive cells 461 to 468 and are stored without any
        ' check.
        ColumnOptions.FirstStratum = CellGrid(461).Con(0)
        ColumnOptions.SecondStratum = CellGrid(462).Con(0)
        ColumnOptions.ThirdStratum = CellGrid(463).Con(0)
        ColumnOptions.FourthStratum = CellGrid(464).Con(0)
        ColumnOptions.FifthStratum = CellGrid(465).Con(0)
        ColumnOptions.SixthStratum = CellGrid(466).Con(0)
        ColumnOptions.SeventhStratum = CellGrid(467).Con(0)
        ColumnOptions.EighthStratum = CellGrid(468).Con(0)

        ' ProcId decides how the method code is read. For 339 the cell value is stored as is. For
        ' 351 and 349 a cell value of 0 becomes code 1 and 1 becomes code 2, each with its own
        ' rate cell. For 350 the code is forced to 99. Any other ProcId or cell value leaves the
        ' code unchanged.
        Select Case ProcId
            Case 339
                ' The raw cell value reaches the next Select as is. A value other than 0, 1, 2 or
                ' 99 matches none of its cases and leaves the bounds as they were.
                ColumnOptions.SamplingMethodCode = CellGrid(469).Con(0)
                ColumnOptions.NullDifference.Value = MathHelper.ReadDouble(CellGrid(470).Con(0))

            Case 351
                Select Case CellGrid(469).Con(0)
                    Case 0
                        ColumnOptions.SamplingMethodCode = 1
                        ColumnOptions.NullDifference.Value = MathHelper.ReadDouble(CellGrid(470).Con(0))
                    Case 1
                        ColumnOptions.SamplingMethodCode = 2
                        ColumnOptions.NullDifference.Value = MathHelper.ReadDouble(CellGrid(471).Con(0))
                End Select
            ' Same mapping and the same cells as ProcId 351.
            Case 349
                Select Case CellGrid(469).Con(0)
                    Case 0
                        ColumnOptions.SamplingMethodCode = 1
                        ColumnOptions.NullDifference.Value = MathHelper.ReadDouble(CellGrid(470).Con(0))
                    Case 1
                        ColumnOptions.SamplingMethodCode = 2
                        ColumnOptions.NullDifference.Value = MathHelper.ReadDouble(CellGrid(471).Con(0))
                End Select
            Case 350
                ColumnOptions.SamplingMethodCode = 99
        End Select

        ' Each method code keeps only its own pair of bounds, taken from cells 476 and 479, and
        ' zeroes the other pairs so values from an earlier call do not linger. ExpectedCount is
        ' filled only for 99.
        Select Case ColumnOptions.SamplingMethodCode
            Case 0
                ColumnOptions.PopulationSizeFirst = CellGrid(476).Con(0)
                ColumnOptions.PopulationSizeSecond = CellGrid(479).Con(0)
                ColumnOptions.LowerBoundFirst = CellGrid(482).Con(0)
                ColumnOptions.UpperBoundFirst = CellGrid(483).Con(0)

                ColumnOptions.LowerBoundSecond = 0
                ColumnOptions.UpperBoundSecond = 0
                ColumnOptions.LowerBoundThird = 0
                ColumnOptions.UpperBoundThird = 0
                ColumnOptions.ExpectedCount = 0

                ' NullDifference must lie strictly between -1 and 1. For example, 0.99 passes,
                ' while -1 or 1.5 fails.
                If ColumnOptions.NullDifference.Value >= 1 Or ColumnOptions.NullDifference.Value <= -1 Then
                    _crossTab.FormError = StringTable2.GetText(1084011)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If

            Case 1
                ColumnOptions.LowerBoundSecond = CellGrid(476).Con(0)
                ColumnOptions.UpperBoundSecond = CellGrid(479).Con(0)

                ColumnOptions.LowerBoundFirst = 0
                ColumnOptions.UpperBoundFirst = 0
                ColumnOptions.LowerBoundThird = 0
                ColumnOptions.UpperBoundThird = 0
                ColumnOptions.ExpectedCount = 0

                If ColumnOptions.NullDifference.Value >= 1 Or ColumnOptions.NullDifference.Value <= -1 Then
                    _crossTab.FormError = StringTable2.GetText(1084011)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If
            Case 2
                ColumnOptions.LowerBoundThird = CellGrid(476).Con(0)
                ColumnOptions.UpperBoundThird = CellGrid(479).Con(0)
                ColumnOptions.LowerBoundFirst = 0
                ColumnOptions.UpperBoundFirst = 0
                ColumnOptions.LowerBoundSecond = 0
                ColumnOptions.UpperBoundSecond = 0
                ColumnOptions.ExpectedCount = 0

                If ColumnOptions.NullDifference.Value >= 1 Or ColumnOptions.NullDifference.Value <= -1 Then
                    _crossTab.FormError = StringTable2.GetText(1084011)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If
            ' Method 99 ignores NullDifference and checks its own range instead.
            Case 99
                ColumnOptions.LowerBoundThird = 0
                ColumnOptions.UpperBoundThird = 0
                ColumnOptions.LowerBoundFirst = 0
                ColumnOptions.UpperBoundFirst = 0
                ColumnOptions.LowerBoundSecond = 0
                ColumnOptions.UpperBoundSecond = 0
                ColumnOptions.ExpectedCount = CellGrid(489).Con(0)
                ' The upper limit is taken as an absolute value, so -0.3 in cell 487 becomes 0.3
                ' and passes the open (0, 1) test. A value of 0 or 1.2 fails.
                ColumnOptions.FirstRange.UpBound = Math.Abs(MathHelper.ReadDouble(CellGrid(487).Con(0)))

                If ColumnOptions.FirstRange.UpBound >= 1 Or ColumnOptions.FirstRange.UpBound <= 0 Then
                    _crossTab.FormError = StringTable2.GetText(1084110)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If

                ' The lower limit is not made absolute and must lie strictly between -1 and 0. For
                ' example, -0.2 passes, while 0.2 or -1 fails.
                ColumnOptions.FirstRange.LowBound = MathHelper.ReadDouble(CellGrid(488).Con(0))

                If ColumnOptions.FirstRange.LowBound >= 0 Or ColumnOptions.FirstRange.LowBound <= -1 Then
                    _crossTab.FormError = StringTable2.GetText(1084233)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If

        End Select

        ' The second code uses the same ProcId mapping as the first but reads cells 511, 473 and
        ' 474. For 339, 351 and 349 it also requires SecondRate to be above zero.
        Select Case ProcId
            Case 339

                ColumnOptions.SamplingMethodCodeSecond = CellGrid(511).Con(0)
                ColumnOptions.SecondRate.Value = MathHelper.ReadDouble(CellGrid(473).Con(0))
                If ColumnOptions.SecondRate.Value <= 0 Then
                    _crossTab.FormError = StringTable2.GetText(1084360)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If

            Case 351
                Select Case CellGrid(511).Con(0)
                    Case 0
                        ColumnOptions.SamplingMethodCodeSecond = 1
                        ColumnOptions.SecondRate.Value = MathHelper.ReadDouble(CellGrid(473).Con(0))
                    Case 1
                        ColumnOptions.SamplingMethodCodeSecond = 2
                        ColumnOptions.SecondRate.Value = MathHelper.ReadDouble(CellGrid(474).Con(0))
                End Select
                ' If cell 511 holds neither 0 nor 1, SecondRate keeps its earlier value, and that
                ' earlier value is what gets checked here.
                If ColumnOptions.SecondRate.Value <= 0 Then
                    _crossTab.FormError = StringTable2.GetText(1084360)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If

            Case 349
                Select Case CellGrid(511).Con(0)
                    Case 0
                        ColumnOptions.SamplingMethodCodeSecond = 1
                        ColumnOptions.SecondRate.Value = MathHelper.ReadDouble(CellGrid(473).Con(0))
                    Case 1
                        ColumnOptions.SamplingMethodCodeSecond = 2
                        ColumnOptions.SecondRate.Value = MathHelper.ReadDouble(CellGrid(474).Con(0))
                End Select
                If ColumnOptions.SecondRate.Value <= 0 Then
                    _crossTab.FormError = StringTable2.GetText(1084360)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If
            Case 350
                ColumnOptions.SamplingMethodCodeSecond = 99
        End Select

        ' Cell 484 goes into exactly one of the first three weights, chosen by the code. Code 99
        ' instead reads cell 492 into FourthWeight and zeroes the rest.
        Select Case ColumnOptions.SamplingMethodCodeSecond
            Case 0
                ColumnOptions.FirstWeight = CellGrid(484).Con(0)
                ColumnOptions.SecondWeight = 0
                ColumnOptions.ThirdWeight = 0
                ColumnOptions.FourthWeight = 0

            Case 1
                ColumnOptions.FirstWeight = 0
                ColumnOptions.SecondWeight = CellGrid(484).Con(0)
                ColumnOptions.ThirdWeight = 0
                ColumnOptions.FourthWeight = 0

            Case 2
                ColumnOptions.FirstWeight = 0
                ColumnOptions.SecondWeight = 0
                ColumnOptions.ThirdWeight = CellGrid(484).Con(0)
                ColumnOptions.FourthWeight = 0

            Case 99
                ColumnOptions.FirstWeight = 0
                ColumnOptions.SecondWeight = 0
                ColumnOptions.ThirdWeight = 0
                ColumnOptions.FourthWeight = CellGrid(492).Con(0)

                ' This upper value must exceed 1 after taking its absolute value, which differs
                ' from FirstRange. For example, -1.5 becomes 1.5 and passes, while 1 or 0.8 fails.
                ColumnOptions.SecondRange.UpBound = Math.Abs(MathHelper.ReadDouble(CellGrid(490).Con(0)))

                If ColumnOptions.SecondRange.UpBound <= 1 Then
                    _crossTab.FormError = StringTable2.GetText(1084451)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If

                ' The lower value is also made absolute and must stay below 1. So -0.4 becomes 0.4
                ' and passes, while -1 becomes 1 and fails.
                ColumnOptions.SecondRange.LowBound = Math.Abs(MathHelper.ReadDouble(CellGrid(491).Con(0)))

                If ColumnOptions.SecondRange.LowBound >= 1 Then
                    _crossTab.FormError = StringTable2.GetText(1084538)
                    _crossTab.ErrorFlag = 1
                    Exit Sub
                End If
        End Select

        ' For method 99 this procedure never reads NullDifference, so these copies carry whatever
        ' value it already holds.
        ColumnOptions.FourthSample.Value = ColumnOptions.NullDifference.Value
        ColumnOptions.FifthSample.Value = ColumnOptions.NullDifference.Value
        ColumnOptions.SecondSample.Value = ColumnOptions.NullDifference.Value
        ColumnOptions.SeventhSample.Value = ColumnOptions.NullDifference.Value
        ColumnOptions.ThirdSample.Value = ColumnOptions.NullDifference.Value

        ' One alpha from cell 6 is copied to every sample, every rate and both ranges, so they all
        ' use the same level.
        ColumnOptions.Alpha2 = MathHelper.ReadDouble(CellGrid(6).Con(0))
        ColumnOptions.NullDifference.AlphaLevel = ColumnOptions.Alpha2
        ColumnOptions.FourthSample.AlphaLevel = ColumnOptions.Alpha2
        ColumnOptions.ThirdSample.AlphaLevel = ColumnOptions.Alpha2
        ColumnOptions.SeventhSample.AlphaLevel = ColumnOptions.Alpha2
        ColumnOptions.FifthSample.AlphaLevel = ColumnOptions.Alpha2
        ColumnOptions.SecondSample.AlphaLevel = ColumnOptions.Alpha2
        ColumnOptions.SecondRate.AlphaLevel = ColumnOptions.Alpha2
        ColumnOptions.ThirdRate.AlphaLevel = ColumnOptions.Alpha2
        ColumnOptions.FourthRate.AlphaLevel = ColumnOptions.Alpha2

        ' ThirdRate and FourthRate mirror SecondRate, which was set or kept by the ProcId Select
        ' above.
        ColumnOptions.ThirdRate.Value = ColumnOptions.SecondRate.Value
        ColumnOptions.FourthRate.Value = ColumnOptions.SecondRate.Value
        ' Cell 5 holds a confidence percentage, and this stores its complement. For example, 95
        ' gives ConfidenceLevel 0.05. The critical value is then the absolute normal quantile at
        ' 0.025, about 1.96.
        ColumnOptions.ConfidenceLevel = 1 - MathHelper.ReadDouble(CellGrid(5).Con(0)) / 100
        ColumnOptions.CriticalValue = Math.Abs(MathHelper2.NormalQuantile(ColumnOptions.ConfidenceLevel / 2))
        ' The text shows 100 times (1 - ConfidenceLevel), so an entry of 95 is shown as 95 between
        ' the two fixed strings.
        ColumnOptions.ConfidenceText = StringTable2.GetText(50052) & FormatHelpers.FormatNumber(100 * (1 - ColumnOptions.ConfidenceLevel), ColumnOptions.PercentFormat) & StringTable2.GetText(29083)
        ColumnOptions.AlphaText = StringTable2.GetText(843270) & FormatHelpers.FormatNumber(ColumnOptions.Alpha2, ColumnOptions.AlphaFormat)


        ' This check runs after the critical value and the text have already been stored. An entry
        ' of 100 gives 0 and fails, and an entry of 0 gives 1 and fails.
        If ColumnOptions.ConfidenceLevel <= 0 Or ColumnOptions.ConfidenceLevel >= 1 Then
            _crossTab.FormError = StringTable2.GetText(1084625)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        ' Alpha must lie strictly inside (0, 1). It has already been copied to every sample and
        ' rate before this check.
        If ColumnOptions.Alpha2 <= 0 Or ColumnOptions.Alpha2 >= 1 Then
            _crossTab.FormError = StringTable2.GetText(1084763)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        ' AdjustedAlpha is double the alpha, capped at 0.45 only when it goes above one half. For
        ' example, 0.2 gives 0.4 and is kept, 0.25 gives exactly 0.5 and is kept, and 0.3 gives
        ' 0.6 and becomes 0.45.
        ColumnOptions.AdjustedAlpha = ColumnOptions.Alpha2 + ColumnOptions.Alpha2
        If ColumnOptions.AdjustedAlpha > 1 / 2 Then ColumnOptions.AdjustedAlpha = 0.45
        ColumnOptions.AdjustedConfidenceText = StringTable2.GetText(50052) & FormatHelpers.FormatNumber(100 * (1 - ColumnOptions.AdjustedAlpha), ColumnOptions.PercentFormat) & StringTable2.GetText(29083)

        ' This is the absolute one-sided normal quantile at alpha. For example, alpha 0.05 gives
        ' about 1.645.
        ColumnOptions.AbsoluteAlpha = Math.Abs(MathHelper2.NormalQuantile(ColumnOptions.Alpha2))
        ColumnOptions.FirstRange.Alpha = ColumnOptions.Alpha2
        ColumnOptions.SecondRange.Alpha = ColumnOptions.Alpha2

    End Sub

End Class
End Namespace

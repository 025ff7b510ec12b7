' Runs a Box-Cox power-transform analysis on numeric data. It reads the rows that pass
' ConditionChecker into predictedSums, and tags each value with a group number in FreqByGroup:
' either the Y variable's position or a category found in a text column. ComputeGroupMeanSD
' transforms the values for one lambda, scaling them by the geometric mean, and measures the
' residual spread around the group means. FindOptimalLambda runs a golden-section search for the
' lambda with the smallest within-group sum of squares, and FindLambdaBound walks away from it to
' where that sum passes a threshold. Run calls the scan first, then ComputeLambdaTable, then
' GetBoxCoxTable, which plots standard deviation against lambda from BoxCoxVal.
Namespace Charting

    '''<summary>
    '''   Class for Box-Cox Values
    ''' </summary>
    Partial Friend NotInheritable Class BoxCoxAnalyzer

#Region "Class Level Arrays"

        'BoxCox Values
        Dim BoxCoxVal() As StatisticalTypes.BoxCoxType
        Private BoxCoxOption As Integer
        Private _GeoCountBC As Double
        Private printMode As Integer

#End Region

#Region "Class Level Working Variables For BoxCox Table"

        'Box-Cox Values
        Dim BoxCoxDelta As Double

        ''' <summary>
        ''' Both scan routines copy BoxCoxDelta and this value into BoxCoxVal(0); SortNonMissing
        ''' then treats DeltaType 0 as no shift, 2 as an automatic shift when the minimum is not
        ''' positive, and any other value as keeping the Delta already set.
        ''' </summary>
        Dim BoxCoxDeltaType As Integer

        Dim ViewBoxCoxData As String

        Dim ViewBoxCoxPlot As String

        Dim ViewBoxCoxLambda As String

        Dim ViewBoxCoxSD As String

        Dim ViewBoxCoxDelta As String

        Dim ViewBoxCoxDelta2 As String

        Private ViewBoxCoxMean As String

        Private ViewBoxCoxFormat As String

#End Region

#Region "Class Level Working Variables for Box Cox Powers"

        'Means Type
        Dim MeanN_all As TestResultTypes.MeanType

        'Factor controls
        Dim FactorY_all() As StatisticalTypes.FactorType

#End Region

#Region "Class Level Working Variables"

        Private errorMessage As String
        Private panel As BRAVATRO.PanelFrm
        ''' <summary>
        ''' Group number for each stored value, 1-based and parallel to predictedSums; element 0 is
        ''' never written by the scans.
        ''' </summary>
        Private FreqByGroup() As Integer
        Private BoxCoxPval As Double
        Private GroupIndex() As Integer
        Private TotalGroups As Integer
        Private reportWriter As PlotData.HeType
        Private StepNum As Integer
        Private ToleranceBC As Double
        Private LambdaLow As Double
        Private LambdaHigh As Double
        Private lambda() As Double
        Private DeltaPercent As Double
        Private ScaleFactor As Double
        Private RankIndex() As Integer
        Private NumIterations As Integer
        Private CurrentStep As Integer
        Private NumColumns As Integer
        Private CountMinX As Integer
        Private CountMaxX As Integer
        Private SumValue As Double
        Private NumRowsOut As Integer
        Private XVarName As String
        Private validRowsCount As Integer
        Private MaxColumns_ScratchArea As Integer
        Private CurrentRow As Integer
        ''' <summary>
        ''' Count of lambda grid entries in BoxCoxVal; GetBoxCoxTable also reads the three entries
        ''' at JBC + 1 to JBC + 3 that follow the grid.
        ''' </summary>
        Private JBC As Integer
        Private recordCount As Integer
        ''' <summary>
        ''' Only element 1 is used; it holds the number of groups, which the searches copy into each
        ''' trial's NumGroups.
        ''' </summary>
        Private JIndex() As Integer
        Private NumCategories As Integer
        Private UserHasSelectedSubset As Integer
        Private MaxRows As Integer
        Private maxObsIndex As Integer
        Private NumYVars As Integer
        Private dataRecords() As PlotData.VariableInfo
        Private rowValues() As Object
        Private ReportTitle As String
        Private OrigVarNum() As Integer
        Private messages() As String
        Private rulers As PlotData.RulerType
        Private RulerList() As PlotData.RulerType
        Private sectionCount As Integer
        Private sectionList() As PlotData.SectionListType
        Private TabStop1 As Integer
        Private TabStop2 As Integer
        Private TabStop3 As Integer
        Private TabStop4 As Integer
        Private TabStop5 As Integer
        Private TabStop6 As Integer
        Private TabStop7 As Integer
        Private TabStop8 As Integer
        Private TabStop9 As Integer
        Private TabStop10 As Integer
        Private TabStop11 As Integer
        Private TabStop12 As Integer
        ''' <summary>
        ''' In ComputeBoxCoxValuesFreq, row 1 lists each distinct category in the order first seen,
        ''' in columns 1 to JIndex(1); its column capacity CountMaxX grows 20 at a time.
        ''' </summary>
        Private deltaValue(,) As Object
        Private CurrentLambda As Double
        ''' <summary>
        ''' Reused read record for ComputeBoxCoxValues; VarNo is set once per Y variable and Row
        ''' once per row before each GetRowValue call.
        ''' </summary>
        Private CurrentValue As ValueModule.ValueType
        Private zeroCount As Integer
        Private valueRecords() As ValueModule.ValueType
        Private labelsExtra() As String
        Private PlotLabels() As String
        ''' <summary>
        ''' Non-missing Y values in read order, 1-based, at the position given by the running
        ''' NumNotMissing count.
        ''' </summary>
        Private predictedSums() As Double
        Private MinSS As Double
        Private ValueText As Object
        ''' <summary>
        ''' Slot 1 takes the category value and slot 2 the numeric value of the current row.
        ''' </summary>
        Private rawValues() As Object
        Private rowProducts(,) As Double
        ''' <summary>
        ''' Passed as X to ComputeGroupMeanSD by both searches and paired index by index with
        ''' FreqByGroup, so the two must hold the same rows in the same order.
        ''' </summary>
        Private VarXSorted() As Double
        Private tableIndex As Integer
        ''' <summary>
        ''' ComputeBoxCoxValuesFreq takes the category column's VarNo from entry maxObsIndex and the
        ''' numeric column's VarNo from entry iy.
        ''' </summary>
        Private indexA() As StatisticalTypes.FactorType

#End Region

#Region "BoxCox Table Subroutines"

        ''' <summary>
        ''' Pools every Y variable into one sample. Each variable's non-missing values are appended
        ''' to predictedSums, and its position ix is recorded as the group, so JIndex(1) ends up as
        ''' the number of variables. The count, extremes and positive count are also gathered in
        ''' BoxCoxVal(0).
        ''' </summary>
        Private Sub ComputeBoxCoxValues()

            Dim KRow As Integer

            Dim value As Double

            Dim fail As Boolean

            Dim ix As Integer

            'First Set Max Row
            MaxRows = ExportHelpers.GetLastDataRow()

            ' Upper bound on stored values: 500 rows and 3 variables reserve 1500 slots, plus the
            ' unused slot 0.
            Dim MemoryNeeded As Integer = MaxRows * NumYVars

            ReDim JIndex(1)
            ' Each Y variable is one group here, so the group count is fixed before any row is
            ' read.
            JIndex(1) = NumYVars

            ReDim predictedSums(MemoryNeeded)

            ReDim FreqByGroup(MemoryNeeded)

            BootstrapLimits.ResetMean(MeanN_all)
            MeanN_all.Mean = 0.0#
            MeanN_all.N = 0

            With BoxCoxVal(0)
                .Delta = BoxCoxDelta
                .DeltaType = BoxCoxDeltaType
                .NumTotalRows = 0
                .NumFiltered = 0
                .NumNotMissing = 0
                .NumPositive = 0
                ' Both extremes start at the same sentinel; the fail flag makes the first stored
                ' value overwrite both, so later comparisons never see the sentinel.
                .YMaximum = -1.7E+308
                .YMinimum = -1.7E+308
                fail = True

                For ix = 1 To NumYVars

                    CurrentValue.VarNo = OrigVarNum(ix)
                    CurrentValue.InternalType = BRAVATRO.Enums._InternalType.Numeric

                    XVarName = ExportHelpers.BuildLabel(zeroCount, 0, 0, OrigVarNum(ix))

                    'step through each row
                    For KRow = 1 To MaxRows

                        ' Counts every row for every variable, so it ends at MaxRows × NumYVars
                        ' whatever the filter does.
                        .NumTotalRows = .NumTotalRows + 1

                        ' Progress is reported at rows 1000, 2000 and so on, restarting for each
                        ' variable.
                        If (KRow Mod 1000) = 0 Then
                            AppHelpers.Tick()
                            RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(268331) & KRow)
                        End If

                        ' Rows this check rejects add nothing but the NumTotalRows count.
                        If ConditionChecker.TryAdvance(KRow) Then

                            CurrentValue.Row = KRow

                            ValueText = ExportHelpers.GetRowValue(CurrentValue)

                            ' Jumps to the end of the row loop so a missing value is neither
                            ' stored nor counted.
                            If CurrentValue.IsMissing Then
                                GoTo Step_160
                            End If

                            .NumNotMissing = .NumNotMissing + 1

                            MeanN_all.N = MeanN_all.N + 1

                            value = CDbl(ValueText)

                            'Store Important Statistic values
                            'sets up array so we can do lambda values correctly
                            predictedSums(.NumNotMissing) = value
                            ' The group is the variable's position: a value read from the second Y
                            ' variable is tagged 2.
                            FreqByGroup(.NumNotMissing) = ix

                            ' Zero is not counted as positive; only strictly positive values raise
                            ' NumPositive.
                            If (value > 0.0#) Then
                                .NumPositive = .NumPositive + 1
                            End If

                            If (fail) Then
                                .YMinimum = value
                                .YMaximum = value
                                fail = False
                            Else

                                If (value < .YMinimum) Then
                                    .YMinimum = value
                                End If

                                If (value > .YMaximum) Then
                                    .YMaximum = value
                                End If

                            End If

                        End If

Step_160:

                    Next

                    AppHelpers.Tick()

                Next

            End With

        End Sub

        ''' <summary>
        ''' Single-variable variant: the numeric column at indexA(iy) supplies the values, and the
        ''' text column at indexA(maxObsIndex) supplies the groups. The categories are numbered in
        ''' first-seen order in deltaValue, and their count is kept in JIndex(1).
        ''' </summary>
        Private Sub ComputeBoxCoxValuesFreq(ByVal iy As Integer)

            Dim ncols As Integer = 2

            Dim irow As Integer

            Dim groupIndex As Integer

            Dim value As Double

            ReDim valueRecords(ncols)
            valueRecords(1).InternalType = BRAVATRO.Enums._InternalType.Text
            valueRecords(1).VarNo = indexA(maxObsIndex).Var.VarNo
            valueRecords(2).InternalType = BRAVATRO.Enums._InternalType.Numeric
            valueRecords(2).VarNo = indexA(iy).Var.VarNo

            ReDim rawValues(ncols)

            ' deltaValue starts with room for 20 categories and grows by 20 when a new category
            ' needs more.
            CountMaxX = 20

            ReDim deltaValue(1, CountMaxX)

            ' First Set Max Row
            MaxRows = ExportHelpers.GetLastDataRow()

            ' At most one value per row is stored, so MaxRows + 1 slots suffice.
            ReDim predictedSums(MaxRows)

            ReDim FreqByGroup(MaxRows)

            CountMinX = 0

            ' After ReDim, JIndex(1) is 0, so the first valid row takes the branch that creates
            ' category 1.
            ReDim JIndex(1)

            CountMaxX = 20

            BootstrapLimits.ResetMean(MeanN_all)
            MeanN_all.Mean = 0.0#
            MeanN_all.N = 0

            With BoxCoxVal(0)
                .Delta = BoxCoxDelta
                .DeltaType = BoxCoxDeltaType
                .NumTotalRows = 0
                .NumFiltered = 0
                .NumNotMissing = 0
                .NumPositive = 0
                Dim FirstPositive As Boolean = False
                .YMaximum = -1.7E+308
                .YMinimum = -1.7E+308

                'Iterate Through each row
                For irow = 1 To MaxRows

                    .NumTotalRows = .NumTotalRows + 1

                    If (irow Mod 1000) = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(268331) & irow)
                    End If

                    If ConditionChecker.TryAdvance(irow) Then

                        ' Counts the rows that pass the filter, before any check for missing
                        ' values.
                        .NumFiltered = .NumFiltered + 1

                        valueRecords(1).Row = irow
                        valueRecords(2).Row = irow

                        'the first value is the category in the text variable and the second is x
                        rawValues(1) = ExportHelpers.GetRowValue(valueRecords(1))
                        rawValues(2) = ExportHelpers.GetRowValue(valueRecords(2))

                        'count the missing values of this row
                        recordCount = 0

                        If (valueRecords(1).IsMissing) Then
                            recordCount += 1
                        End If

                        If (valueRecords(2).IsMissing) Then
                            recordCount += 1
                        End If

                        ' A row is kept only when both the category and the numeric value are
                        ' present.
                        If Not valueRecords(1).IsMissing And Not valueRecords(2).IsMissing Then

                            .NumNotMissing = .NumNotMissing + 1

                            MeanN_all.N = MeanN_all.N + 1

                            validRowsCount = JIndex(1)

                            'row is filled
                            If (validRowsCount > 0) Then

                                'look for the category among those already found
                                groupIndex = RankStatistics.FindValueIndex(rawValues(1), validRowsCount, 1, valueRecords(1).DataType, deltaValue)

                                If (groupIndex = 0) Then

                                    validRowsCount += 1

                                    ' The 21st distinct category raises the capacity from 20 to 40
                                    ' before it is stored.
                                    If (validRowsCount > CountMaxX) Then
                                        CountMaxX = CountMaxX + 20
                                        ReDim Preserve deltaValue(MaxColumns_ScratchArea, CountMaxX)
                                    End If

                                    'add the new category
                                    deltaValue(1, validRowsCount) = rawValues(1)
                                    JIndex(1) = validRowsCount
                                    groupIndex = validRowsCount
                                End If
                            Else
                                ' First kept row: its category becomes group 1 without a search.
                                groupIndex = 1
                                JIndex(1) = 1
                                deltaValue(1, 1) = rawValues(1)
                            End If

                            ' Categories A, B, A on three kept rows give groups 1, 2, 1 and leave
                            ' JIndex(1) at 2.
                            FreqByGroup(.NumNotMissing) = groupIndex

                            value = CDbl(rawValues(2))

                            'Store Important Statistic values
                            predictedSums(.NumNotMissing) = value

                            If (value > 0.0#) Then
                                .NumPositive = .NumPositive + 1
                            End If

                            ' Despite its name, the flag marks whether any value has been stored
                            ' yet, so the first value sets both extremes.
                            If (FirstPositive = 0) Then

                                .YMinimum = value
                                .YMaximum = value

                                FirstPositive = True

                            Else

                                If (value < .YMinimum) Then
                                    .YMinimum = value
                                End If

                                If (value > .YMaximum) Then
                                    .YMaximum = value
                                End If

                            End If

                        End If

                    End If

                Next irow

            End With

            AppHelpers.Tick()

        End Sub

        'Main routine to get max boxcox_rows
        Private Sub GetBoxCoxTable()

            ' Plots standard deviation against lambda from BoxCoxVal. Entries 1 to JBC form the
            ' grid, JBC + 2 and JBC + 3 mark the ends of an interval, and JBC + 1 is a single
            ' marked point. It needs at least 4 non-missing values in MeanN_all.N.
            Dim IRow As Integer, iz As Integer, minn As Integer

            Dim SPP As ChartStructures.SpInParmsType

            Dim CData() As ChartStructures.PlotArrayType

            minn = CInt(MeanN_all.N)

            ' With fewer than 4 values nothing is plotted and the plot settings are left
            ' untouched.
            If (minn < 4) Then
                Exit Sub
            End If

            UserHasSelectedSubset = 0

            With SPP

                .Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
                .VariableLabels = zeroCount

                ' Fixed positions in dataRecords supply the edit flag, the group names and the
                ' axis and title labels.
                .EditInteractive = CInt(dataRecords(42).Val(0))

                .Overlay = 0

                ' The points are split into five groups, one per kind of mark built below.
                .NumGroups = 5

                ReDim .GroupName(.NumGroups)

                .GroupName(1) = CStr(dataRecords(65).Val(0))
                .GroupName(2) = StringTable2.GetText(539197)
                .GroupName(3) = CStr(dataRecords(63).Val(0))
                .GroupName(4) = CStr(dataRecords(64).Val(0))
                .GroupName(5) = CStr(dataRecords(62).Val(0))

                Dim _lowerX As Integer = JBC + 1

                Dim lowerX1 As Integer = JBC + 2

                Dim lowerX2 As Integer = JBC + 3

                Dim deltaText As String = FormatHelpers.FormatNumber(BoxCoxVal(0).Delta, ViewBoxCoxDelta)

                ' The Y-axis label differs depending on whether a nonzero delta shift was applied.
                If (BoxCoxVal(0).Delta = 0.0#) Then
                    .Labels.YVar = CStr(dataRecords(66).Val(0))
                Else
                    .Labels.YVar = CStr(dataRecords(67).Val(0))
                End If

                .Labels.T = CStr(dataRecords(59).Val(0))

                .DataLabelVar = 0
                .Labels.X = CStr(dataRecords(61).Val(0))
                .Labels.Y = .Labels.YVar
                .Labels.Z = XVarName
                .Labels.D = FormatHelpers.FormatNumber(BoxCoxVal(0).Delta, ViewBoxCoxFormat)

                .Labels.T2 = CStr(dataRecords(68).Val(0))

                .Labels.G = ""

                .OutMsg = .Labels.T

                .Labels.XVarDataType = ValueModule.DataKind.Ascending2
                .Labels.YVarDataType = ValueModule.DataKind.Ascending2

                .PlotSubType = dataRecords(41).Plot_sub1

                .ShowRadiusPct = dataRecords(41).Rpct
                .ShowAlpha = dataRecords(41).Alpha
                .ShowNoInt = dataRecords(41).Noint

                ' Counts the grid entries whose lambda lies inside the interval from entry JBC + 2
                ' to entry JBC + 3, ends included; these are drawn again as group 3.
                Dim CountY1 As Integer = 0

                For iz = 1 To JBC

                    If _
                        ((BoxCoxVal(iz).Lambda >= BoxCoxVal(lowerX1).Lambda) _
                         AndAlso (BoxCoxVal(iz).Lambda <= BoxCoxVal(lowerX2).Lambda)) Then
                        CountY1 = CountY1 + 1
                    End If

                Next

                'Will add first and last y values twice for a best fit orange overlay lines
                .NumRows = JBC + CountY1 + 3 + 2 + 2 + 1

                ReDim CData(.NumRows)

                IRow = 0

                ' Group 1 covers the whole grid plus the three extra entries after it.
                For iz = 1 To JBC + 3

                    IRow = IRow + 1

                    With CData(IRow)
                        .Group = 1
                        .Text = iz.ToString()
                        .W = 1.0#
                        .F = 1.0#
                        .X = BoxCoxVal(iz).Lambda
                        .Y = BoxCoxVal(iz).StandardDeviation
                    End With

                Next

                'Orange Reference Lines
                IRow = IRow + 1

                ' Group 2 is a pair of points at the interval ends, both at the larger of the
                ' standard deviations at the first and last grid entries, so they form a level
                ' line across the top.
                With CData(IRow)
                    .Group = 2
                    .Text = StringTable2.GetText(534292)
                    .W = 1.0#
                    .F = 1.0#
                    .X = BoxCoxVal(lowerX1).Lambda
                    .Y = MathHelper.Larger(BoxCoxVal(1).StandardDeviation, BoxCoxVal(JBC).StandardDeviation)
                End With

                IRow = IRow + 1

                With CData(IRow)
                    .Group = 2
                    .Text = StringTable2.GetText(534292)
                    .W = 1.0#
                    .F = 1.0#
                    .X = BoxCoxVal(lowerX2).Lambda
                    .Y = MathHelper.Larger(BoxCoxVal(1).StandardDeviation, BoxCoxVal(JBC).StandardDeviation)
                End With

                ' Group 3 repeats the grid points inside the interval so they can be drawn in
                ' their own style.
                For iz = 1 To JBC

                    If _
                        ((BoxCoxVal(iz).Lambda >= BoxCoxVal(lowerX1).Lambda) _
                         AndAlso (BoxCoxVal(iz).Lambda <= BoxCoxVal(lowerX2).Lambda)) Then
                        IRow = IRow + 1

                        With CData(IRow)
                            .Group = 3
                            .Text = iz.ToString()
                            .W = 1.0#
                            .F = 1.0#
                            .X = BoxCoxVal(iz).Lambda
                            .Y = BoxCoxVal(iz).StandardDeviation
                        End With
                    End If

                Next

                'With orange lines now we can add them last so that they will appear below the rest
                IRow = IRow + 1

                ' Group 4 places the interval ends on the curve itself, at each end's own standard
                ' deviation.
                With CData(IRow)
                    .Group = 4
                    .Text = StringTable2.GetText(534292)
                    .W = 1.0#
                    .F = 1.0#
                    .X = BoxCoxVal(lowerX1).Lambda
                    .Y = BoxCoxVal(lowerX1).StandardDeviation
                End With

                IRow = IRow + 1

                With CData(IRow)
                    .Group = 4
                    .Text = StringTable2.GetText(534292)
                    .W = 1.0#
                    .F = 1.0#
                    .X = BoxCoxVal(lowerX2).Lambda
                    .Y = BoxCoxVal(lowerX2).StandardDeviation
                End With

                IRow = IRow + 1

                ' Group 5 is the single entry at JBC + 1.
                With CData(IRow)
                    .Group = 5
                    .Text = StringTable2.GetText(539256)
                    .W = 1.0#
                    .F = 1.0#
                    .X = BoxCoxVal(_lowerX).Lambda
                    .Y = BoxCoxVal(_lowerX).StandardDeviation
                End With

                If (IRow > 0) Then

                    ChartHelpers.ShowScatterPlot(SPP, CData, UserHasSelectedSubset, PlotLabels, dataRecords(41).Val(0),
                                                 panel)

                End If

            End With

        End Sub

#End Region

        ''' <summary>
        ''' Golden-section search for the lambda that minimises SumOfSquares from
        ''' ComputeGroupMeanSD. It runs between xlow and xhigh, with at most IY extra evaluations
        ''' after the first three. Every trial is kept in BC, and the one with the lowest sum found
        ''' at the interior points is returned. OldNumRejects is passed back as the index of the
        ''' last trial.
        ''' </summary>
        Private Function FindOptimalLambda(ByVal BC1 As StatisticalTypes.BoxCoxType, ByVal IY As Integer, ByVal Tol As Double,
                                      ByVal xlow As Double, ByVal xhigh As Double, ByRef OldNumRejects As Integer) _
            As StatisticalTypes.BoxCoxType

            Dim NewNumRejects As Integer

            Dim SDFxhigh As Double
            Dim SDF1 As Double
            Dim SDF2 As Double

            Dim SDFXLow As Double
            ' K = (3 − √5) / 2 ≈ 0.381966 is the golden-section fraction that places each new
            ' interior point.
            Dim K As Double = (3.0# - Math.Sqrt(5.0#)) / 2.0#

            Dim xv1 As Double

            Dim xv12 As Double
            'local variables for GOLDEN

            Dim BC() As StatisticalTypes.BoxCoxType

            Dim MIN_N As Integer

            OldNumRejects = 0

            ' Three starting trials plus at most IY loop trials use indexes 0 to IY + 2.
            ReDim BC(IY + 2)

            ' The low-end trial is built field by field, with SampleCount taken from GeoCnt; the
            ' other trials are clones of BC1 with a new Lambda.
            With BC(OldNumRejects)
                .SampleCount = CInt(BC1.GeoCnt)
                .Lambda = xlow
                .GeoMean = BC1.GeoMean
                .GeoCnt = BC1.GeoCnt
                .NumGroups = JIndex(1)
            End With

            ComputeGroupMeanSD(VarXSorted, FreqByGroup, BC(OldNumRejects))

            SDFXLow = BC(OldNumRejects).SumOfSquares
            OldNumRejects += 1

            With BC(OldNumRejects)
                BC(OldNumRejects) = CType(BC1.Clone(), StatisticalTypes.BoxCoxType)
                .Lambda = xhigh
                .NumGroups = JIndex(1)
            End With

            ComputeGroupMeanSD(VarXSorted, FreqByGroup, BC(OldNumRejects))

            SDFxhigh = BC(OldNumRejects).SumOfSquares
            ' With xlow = −2 and xhigh = 2, xv1 = −2 + 0.382 × 4 ≈ −0.472.
            xv1 = xlow + K * (xhigh - xlow)
            OldNumRejects += 1

            BC(OldNumRejects) = CType(BC1.Clone(), StatisticalTypes.BoxCoxType)
            BC(OldNumRejects).Lambda = xv1
            BC(OldNumRejects).NumGroups = JIndex(1)

            ComputeGroupMeanSD(VarXSorted, FreqByGroup, BC(OldNumRejects))

            SDF1 = BC(OldNumRejects).SumOfSquares

            ' When the interior point is no lower than both ends, the search does not start.
            ' BC(0), the low end, is returned if it is strictly below the high end; otherwise
            ' BC(1), the high end, is returned.
            If ((Math.Max(SDFXLow, SDFxhigh) <= SDF1)) Then

                If ((SDFXLow < SDFxhigh)) Then
                    Return BC(0)
                End If

                Return BC(1)
            End If

            ' The running minimum starts at the interior trial at index 2; the end trials never
            ' become the result past this point.
            MIN_N = OldNumRejects

            For NewNumRejects = 1 To IY

                ' Stops when the bracket is narrower than Tol.
                If (System.Math.Abs(xhigh - xlow) < Tol) Then
                    Exit For

                End If

                ' Continuing the example, xv12 = −0.472 + 0.382 × 2.472 ≈ 0.472.
                xv12 = xv1 + K * (xhigh - xv1)
                OldNumRejects += 1

                BC(OldNumRejects) = CType(BC1.Clone(), StatisticalTypes.BoxCoxType)
                BC(OldNumRejects).Lambda = xv12
                BC(OldNumRejects).NumGroups = JIndex(1)

                ComputeGroupMeanSD(VarXSorted, FreqByGroup, BC(OldNumRejects))

                If (BC(OldNumRejects).SumOfSquares < BC(MIN_N).SumOfSquares) Then
                    MIN_N = OldNumRejects
                End If

                SDF2 = BC(OldNumRejects).SumOfSquares

                ' A new point at or above the worse end value ends the search, with the best
                ' interior trial so far.
                If ((SDF2 >= Math.Max(SDFXLow, SDFxhigh))) Then
                    Exit For

                End If

                If ((SDF1 <= SDF2)) Then
                    xhigh = xlow
                    xlow = xv12

                Else
                    ' The new point is better, so the old interior point becomes the low end and
                    ' the new point becomes the interior point with its sum.
                    xlow = xv1
                    xv1 = xv12
                    SDF1 = SDF2

                End If

            Next

            'Return the value at which the objective function is a minimum
            Return BC(MIN_N)

        End Function 'End Golden Function

        ''' <summary>
        ''' Finds one end of an interval around the lambda in BC1: below it when hb = 0, otherwise
        ''' above it. The interval end is where SumOfSquares rises past SSO = BC1.SumOfSquares ×
        ''' exp(zeta / GeoCnt). The search steps outward in whole units until the sum passes SSO,
        ''' then halves the gap up to IY times. It returns the last midpoint trial.
        ''' </summary>
        Private Function FindLambdaBound(ByVal hb As Integer, ByVal IY As Integer, ByVal Tol As Double,
                                      ByVal Delt_percent As Double, ByVal BC1 As StatisticalTypes.BoxCoxType) _
            As StatisticalTypes.BoxCoxType

            Dim LU As Double
            Dim zeta As Double, bo As Double, qo As Double, SSO As Double
            Dim trialIndex As Integer
            Dim k1 As Integer, i20 As Integer
            Dim BC() As StatisticalTypes.BoxCoxType

            Dim lambda_high As Double, lambda_low As Double

            ' bo turns the percent into a fraction (95 becomes 0.95), and qo is passed as 1; zeta
            ' is whatever MathHelper2.InverseChiSquare returns for these two values.
            bo = Delt_percent / 100.0#
            qo = 1.0#
            zeta = MathHelper2.InverseChiSquare(bo, qo)
            ' With no positive values there is nothing to scale by, so BC1 is returned as a copy
            ' and no search runs.
            If (BC1.GeoCnt > 0) Then
                zeta /= BC1.GeoCnt
            Else
                Return CType(BC1.Clone(), StatisticalTypes.BoxCoxType)
            End If
            LU = Math.Exp(zeta)
            ' If zeta were 4 and GeoCnt 40, LU = e^0.1 ≈ 1.105, so the threshold sits about 10.5%
            ' above the optimum's sum of squares.
            SSO = BC1.SumOfSquares * LU
            ' Size arrays
            trialIndex = -1
            ReDim BC(IY + 10)
            lambda_low = BC1.Lambda
            lambda_high = BC1.Lambda

            ' Steps one unit at a time, at most 10 times. From an optimum of 0.5 with hb = 0, the
            ' trials are −0.5, −1.5 and so on, stopping at the first whose sum exceeds SSO.
            For k1 = 1 To 10

                trialIndex += 1

                BC(trialIndex) = CType(BC1.Clone(), StatisticalTypes.BoxCoxType)
                ' Only the searched side moves; the other end stays at BC1's lambda, so the
                ' bracket spans the optimum and the first trial outside the threshold.
                If (hb = 0) Then
                    lambda_low -= 1.0#
                    BC(trialIndex).Lambda = lambda_low
                Else
                    lambda_high += 1.0#
                    BC(trialIndex).Lambda = lambda_high
                End If
                BC(trialIndex).NumGroups = JIndex(1)

                ComputeGroupMeanSD(VarXSorted, FreqByGroup, BC(trialIndex))

                If (BC(trialIndex).SumOfSquares > SSO) Then

                    Exit For
                End If

            Next

            'Through the secant method
            For i20 = 1 To IY

                trialIndex += 1

                BC(trialIndex) = CType(BC1.Clone(), StatisticalTypes.BoxCoxType)
                ' Each pass tests the midpoint of the current bracket.
                BC(trialIndex).Lambda = (lambda_low + lambda_high) / 2.0#
                BC(trialIndex).NumGroups = JIndex(1)

                ComputeGroupMeanSD(VarXSorted, FreqByGroup, BC(trialIndex))

                ' A sum above SSO means the midpoint is outside the interval, so it replaces the
                ' outer end; a sum below means it is inside, so it replaces the inner end. An
                ' exact tie closes the bracket at the midpoint.
                If (BC(trialIndex).SumOfSquares > SSO) Then
                    If (hb = 0) Then
                        lambda_low = BC(trialIndex).Lambda
                    Else
                        lambda_high = BC(trialIndex).Lambda
                    End If
                ElseIf (BC(trialIndex).SumOfSquares < SSO) Then
                    If (hb = 0) Then
                        lambda_high = BC(trialIndex).Lambda
                    Else
                        lambda_low = BC(trialIndex).Lambda
                    End If
                Else
                    lambda_low = BC(trialIndex).Lambda
                    lambda_high = BC(trialIndex).Lambda
                End If

                ' Test if we have reached desired tolerance in lambda values
                If (System.Math.Abs(lambda_low - lambda_high) < Tol) Then
                    ' Pushing the loop variable past IY ends the loop after this pass, once the
                    ' bracket is narrower than Tol.
                    i20 = IY + 1
                End If

            Next

            ' The result is the last midpoint evaluated, not necessarily the one closest to SSO.
            Return BC(trialIndex)

        End Function

        ''' <summary>
        ''' Applies the Box-Cox transform with lambda YTrans.Lambda to the first SampleCount values
        ''' of X, scaled by YTrans.GeoMean. It then fills YTrans with the overall mean, group means,
        ''' residuals, their sum of squares and residual standard deviation, a Shapiro-Wilk result
        ''' on the residuals, and Levene via a one-way ANOVA on the transformed values sorted by
        ''' group. group(i) must lie in 1 to NumGroups.
        ''' </summary>
        Private Sub ComputeGroupMeanSD(ByVal X() As Double, ByVal group() As Integer,
                                       ByRef YTrans As StatisticalTypes.BoxCoxType)

            Dim ranks As Integer
            Dim resid As Double
            Dim iKRow As Integer

            Dim maxrep As Integer

            Dim kr As Integer

            Dim Cell() As Integer

            Dim LambdaX(,) As Double
            Dim x_ As Double

            Dim CurRowNum As Integer

            RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(817637))

            ' With 2 or fewer samples it falls back to GeoCnt; if that is also below 2, it returns
            ' with YTrans left as passed in.
            If (YTrans.SampleCount <= 2) Then

                If (YTrans.GeoCnt >= 2.0#) Then
                    YTrans.SampleCount = CInt(YTrans.GeoCnt)
                Else
                    Exit Sub
                End If

            End If

            ReDim YTrans.YLambda(YTrans.SampleCount)
            YTrans.Sum = 0.0#
            YTrans.SumCnt = 0

            ReDim YTrans.GroupMean(YTrans.NumGroups)
            ReDim YTrans.GroupCount(YTrans.NumGroups)

            For iKRow = 1 To YTrans.NumGroups

                YTrans.GroupMean(iKRow) = 0.0#
                YTrans.GroupCount(iKRow) = 0

            Next


            'We need to subtract 1 from each Lambda value then divide by Lambda

            If (YTrans.Lambda = 0.0#) Then

                ' Lambda 0 uses the log, multiplied by the geometric mean: x = e with GeoMean 2
                ' gives 2.
                For iKRow = 1 To YTrans.SampleCount

                    x_ = Math.Log(X(iKRow))
                    YTrans.SumCnt = YTrans.SumCnt + 1

                    YTrans.YLambda(YTrans.SumCnt) = x_ * YTrans.GeoMean
                    YTrans.Sum = YTrans.Sum + YTrans.YLambda(YTrans.SumCnt)
                    YTrans.GroupMean(group(iKRow)) += YTrans.YLambda(YTrans.SumCnt)
                    YTrans.GroupCount(group(iKRow)) += 1

                Next

            ElseIf (YTrans.Lambda > 0.0#) Then

                ' The divisor is λ·G^(λ−1): λ = 0.5 and G = 4 give 0.25, so x = 9 maps to (3 − 1)
                ' / 0.25 = 8. This geometric-mean scaling keeps sums of squares at different
                ' lambdas on one scale, which the searches rely on to compare them.
                If (YTrans.GeoMean > 0.0#) Then
                    YTrans.GeoMeanLambda = YTrans.Lambda * Math.Pow(YTrans.GeoMean, (YTrans.Lambda - 1.0#))
                Else
                    ' Without a positive geometric mean the divisor is 1, leaving the plain (x^λ −
                    ' 1).
                    YTrans.GeoMeanLambda = 1.0#
                End If

                For iKRow = 1 To YTrans.SampleCount

                    x_ = Math.Pow(X(iKRow), YTrans.Lambda)
                    YTrans.SumCnt = YTrans.SumCnt + 1
                    YTrans.YLambda(YTrans.SumCnt) = (x_ - 1.0#) / YTrans.GeoMeanLambda
                    YTrans.Sum = YTrans.Sum + YTrans.YLambda(YTrans.SumCnt)
                    YTrans.GroupMean(group(iKRow)) += YTrans.YLambda(YTrans.SumCnt)
                    YTrans.GroupCount(group(iKRow)) += 1

                Next

            Else

                If (YTrans.GeoMean > 0.0#) Then
                    YTrans.GeoMeanLambda = YTrans.Lambda * Math.Pow(YTrans.GeoMean, (YTrans.Lambda - 1.0#))
                Else
                    YTrans.GeoMeanLambda = 1.0#
                End If

                ' The loop counts down, but CurRowNum counts up: with 3 samples, iKRow = 3 reads
                ' row 1. All three branches therefore store values in row order, which the
                ' residual loop below depends on when it pairs YLambda(i) with group(i).
                For iKRow = YTrans.SampleCount To 1 Step -1

                    CurRowNum = YTrans.SampleCount + 1 - iKRow
                    x_ = Math.Pow(X(CurRowNum), YTrans.Lambda)
                    YTrans.SumCnt = YTrans.SumCnt + 1
                    YTrans.YLambda(YTrans.SumCnt) = (x_ - 1.0#) / YTrans.GeoMeanLambda
                    YTrans.Sum = YTrans.Sum + YTrans.YLambda(YTrans.SumCnt)
                    YTrans.GroupMean(group(CurRowNum)) += YTrans.YLambda(YTrans.SumCnt)
                    YTrans.GroupCount(group(CurRowNum)) += 1

                Next

            End If

            If (YTrans.SumCnt > 0) Then
                YTrans.Mean = YTrans.Sum / YTrans.SumCnt
            Else
                YTrans.Mean = -1.7E+308
            End If

            ' A group with no values gets mean 0 instead of a division by zero.
            For iKRow = 1 To YTrans.NumGroups
                If (YTrans.GroupCount(iKRow) > 0) Then
                    YTrans.GroupMean(iKRow) /= YTrans.GroupCount(iKRow)
                Else
                    YTrans.GroupMean(iKRow) = 0.0#
                End If

            Next

            ' The largest group size sets the second dimension of LambdaX, one column per
            ' observation in a group.
            maxrep = 0

            ReDim Cell(YTrans.NumGroups)

            For iKRow = 1 To YTrans.NumGroups

                If (maxrep < YTrans.GroupCount(iKRow)) Then
                    maxrep = YTrans.GroupCount(iKRow)
                End If

                Cell(iKRow) = 0

            Next

            ReDim LambdaX(YTrans.NumGroups, maxrep)

            YTrans.SumOfSquares = 0.0#
            ReDim YTrans.Resid(YTrans.SumCnt)

            ' Cell counts each group's values as they are placed, so after the loop Cell(k) equals
            ' GroupCount(k) and LambdaX(k, 1..Cell(k)) holds group k's transformed values.
            For iKRow = 1 To YTrans.SumCnt
                kr = group(iKRow)
                Cell(kr) += 1
                LambdaX(kr, Cell(kr)) = YTrans.YLambda(iKRow)
                resid = YTrans.YLambda(iKRow) - YTrans.GroupMean(kr)
                YTrans.Resid(iKRow) = resid
                YTrans.SumOfSquares = YTrans.SumOfSquares + resid * resid
            Next


            'Compute SD of the residuals

            If (YTrans.SumCnt = 1) Then
                YTrans.StandardDeviation = 0.0#
            Else
                ' Divides by observations minus groups: a sum of squares of 14 over 10 values in 3
                ' groups gives √2 ≈ 1.414.
                YTrans.StandardDeviation = Math.Sqrt(YTrans.SumOfSquares / (YTrans.SumCnt - YTrans.NumGroups))
            End If

            ShapiroWilkHelper.ComputeShapiroWilk(YTrans.SampleCount, YTrans.Resid, YTrans.SWilk, YTrans.SWilkProb, ranks)

            ' The group rows are sorted before the variance test, which receives LambdaX and Cell
            ' as its per-group data.
            MatrixPrinter.SortRowsAscending(YTrans.NumGroups, Cell, LambdaX)

            BootstrapLimits.InitializeEqualVariance(YTrans.Levene)

            ' The test runs at alpha 0.05, and only when at least one group holds a value;
            ' otherwise Levene keeps its initialised state.
            If (maxrep > 0) Then
                YTrans.Levene.Alpha = 0.05
                BootstrapLimits.RunOneWayAnova(YTrans.NumGroups, LambdaX, Cell, YTrans.Levene)
            End If

        End Sub

        ''' <summary>
        ''' Sorts Y_array and group together, applies the delta shift chosen by DeltaType, and keeps
        ''' only shifted values above 0 in YLambda with their groups. It sets GeoCnt, GeoMean and
        ''' NumNotMissing to the kept count, and renumbers the groups so none is empty. Y_array is
        ''' reordered in place; YLambda, group and nonmis_indexes are replaced for the caller.
        ''' </summary>
        Private Sub SortNonMissing(ByRef nonmis_indexes As Integer, ByVal Y_array() As Double,
                                   ByRef YLambda() As Double, ByRef group() As Integer,
                                   ByRef ycol As StatisticalTypes.BoxCoxType)

            Dim lvalu As Double, xbar As Double, i As Integer, k As Integer, r As Integer

            Dim itemp_ab() As Integer

            Dim groupCounts() As Integer

            'these are the spots that guy sorted
            Dim _temp_y() As Double = DirectCast(Y_array.Clone(), Double())

            'these go along with the proper x
            Dim _temp_group() As Integer = DirectCast(group.Clone(), Integer())

            Dim sort() As Integer
            'sort is N array index, Need N+1 ranks

            ReDim sort(ycol.NumNotMissing)

            'rank orders the y array, so we don't have to deal with things with the array below
            RankUtilities.SortIndices2(ycol.NumNotMissing, _temp_y, sort)

            ' Both arrays are read from their copies through the same index array, so each value
            ' keeps its group.
            For k = 1 To ycol.NumNotMissing

                Y_array(k) = _temp_y(sort(k))
                group(k) = _temp_group(sort(k))

            Next

            '    the Box-Cox Transformation to the Response Variable
            '    when the Minimal Value is Nonpositive

            ReDim YLambda(ycol.NumNotMissing)

            With ycol

                .GeoCnt = 0.0#
                .GeoMean = 0.0#

                ' Optionally modify Y values, add DELTA

                If (.NumNotMissing > 0) Then

                    Select Case (.DeltaType)
                        Case 0
                            .Delta = 0.0#
                        Case 1
                            ' DeltaType 1 keeps the Delta already in ycol; any value other than 0,
                            ' 1 or 2 also falls through with Delta unchanged.
                            GoTo Step2

                        Case 2

                            If (.YMinimum <= 0.0#) Then
                                lvalu = .YMaximum - .YMinimum
                                If (lvalu = 0.0#) Then
                                    lvalu = 1.0#
                                End If
                                ' Minimum −3 and maximum 7 give a range of 10 and Delta = 3 + 0.1
                                ' = 3.1, so the smallest value becomes 0.1. When all values are
                                ' equal, the range is taken as 1.
                                .Delta = -.YMinimum + lvalu * 0.01
                            Else
                                .Delta = 0.0#
                            End If

                    End Select

Step2:

                    'Fix up the Geometric Mean
                    ReDim itemp_ab(.NumNotMissing)

                    ' Counts are indexed by group number, so every group value must lie in 1 to
                    ' nonmis_indexes.
                    ReDim groupCounts(nonmis_indexes)

                    'step through every record
                    For r = 1 To .NumNotMissing

                        ' Values still at or below 0 after the shift are dropped here, so kept
                        ' values and their groups are packed toward the front.
                        lvalu = Y_array(r) + .Delta

                        'put in values of bx greater than 0 (geometric mean is
                        'undefined for zero and negative values)

                        If (lvalu > 0.0#) Then

                            .GeoCnt = .GeoCnt + 1.0#
                            YLambda(CInt(.GeoCnt)) = lvalu
                            itemp_ab(CInt(.GeoCnt)) = group(r)
                            groupCounts(group(r)) += 1

                            'The geometric mean is simply the exp() of the average
                            'of the log() for each non missing value.  Always positive number.
                            .GeoMean += Math.Log(lvalu)

                        End If

                    Next

                    'if we have a geometric count,
                    If (.GeoCnt > 0.0#) Then

                        'xbar is average
                        xbar = .GeoMean / .GeoCnt

                        ' Values 1, 4 and 16 have a mean log of ln 4, so GeoMean = 4. With no kept
                        ' values it is set to 0.
                        .GeoMean = Math.Exp(xbar)

                    Else

                        .GeoMean = 0.0#

                    End If

                    ' From here on the count covers only the kept positive values.
                    .NumNotMissing = CInt(.GeoCnt)

                    ' count the groups that still hold values
                    Dim total_groups_notmissing As Integer = 0

                    For i = 1 To nonmis_indexes
                        If (groupCounts(i) > 0) Then
                            total_groups_notmissing += 1
                        End If
                    Next

                    'renumber the groups when some of them are empty
                    If (total_groups_notmissing < nonmis_indexes) Then

                        ' Walks the empty groups from the top down, so each comparison uses the
                        ' original numbering. With groups 1 to 4 and group 2 empty, labels 3 and 4
                        ' become 2 and 3, and the count drops to 3.
                        For i = nonmis_indexes To 1 Step -1

                            If (groupCounts(i) = 0) Then

                                For k = 1 To CInt(.GeoCnt)
                                    If (itemp_ab(k) > i) Then
                                        itemp_ab(k) = itemp_ab(k) - 1

                                    End If
                                Next

                            End If

                        Next

                        nonmis_indexes = total_groups_notmissing

                    End If

                    ReDim Preserve YLambda(.NumNotMissing)
                    ReDim Preserve itemp_ab(.NumNotMissing)
                    ' group becomes a copy of the kept labels, sized NumNotMissing + 1, matching
                    ' YLambda.
                    group = CType(itemp_ab.Clone(), Integer())

                End If

            End With

        End Sub


        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
        ''' their order (reading and set-up first).
        ''' </summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' The steps read the panel's records through this field, so it is set before any of
            ' them runs.
            dataRecords = Records
            panel = Frm
            ' A single entry gives ComputeBoxCoxValues a BoxCoxVal(0) to fill.
            ReDim BoxCoxVal(0)
            ComputeBoxCoxValues()
            ComputeLambdaTable()
            ' Runs last because it reads MeanN_all.N from the scan and BoxCoxVal entries 1 to JBC
            ' + 3.
            GetBoxCoxTable()
        End Sub
    End Class

End Namespace

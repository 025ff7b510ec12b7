Option Strict Off
Option Explicit On
Namespace Charting
Partial Module BootstrapRegression
    Public Sub ComputePureError(ByRef X() As Double, ByRef Y() As Double, ByRef Wt() As Double, ByRef LR As DemingModel.LinRegType)
        '    This procedure computes the following and places them in LR:
        '       PureErrorSS
        '       LOFSS
        '       PureErrorDF
        '       PureErrorNG
        '       DFLOF
        '       PureErrorMS
        '       LOFMS
        '       PureErrorF
        '       PureErrorPr
        '
        '    It assumes that LR contains at least the MSE, SSE, df, and N.

        Dim MaxNumGroups As Integer
        Dim NumGroups As Integer
        Dim J As Integer
        Dim K As Integer
        Dim I As Integer
        Dim IRecord() As Integer
        Dim WTVal As Double
        Dim NRows As Integer

        NRows = CInt(LR.N)
        ' Each group needs at least two points, so N/2 groups is the limit; the arrays are used
        ' from index 1.
        MaxNumGroups = CInt(NRows / 2.0# + 2.0#)
        RankUtilities.SortIndices2(NRows, X, IRecord)

        Dim GroupN() As Double
        Dim YB() As Double
        Dim YY() As Double
        Dim GC() As Double
        ReDim GroupN(MaxNumGroups) : ReDim YB(MaxNumGroups) : ReDim YY(MaxNumGroups) : ReDim GC(MaxNumGroups)
        NumGroups = 0
        K = 1
        Dim XVal As Double
        ' Starts at the missing-value marker, which X never holds here because missing points are
        ' skipped, so the first point always opens a new run.
        Dim XOld As Double = -1.7E+308
        Dim WTHigh As Double
        Dim YBHigh As Double
        ' Points are visited in ascending X order, so replicates of an X value sit next to each
        ' other and form one run.
        For I = 1 To LR.N
            J = IRecord(I)
            If X(J) <> -1.7E+308 AndAlso Y(J) <> -1.7E+308 Then
                ' Weights are used only when LR.WP > 0; a point with zero or negative weight is
                ' left out of every group.
                If LR.WP > 0 Then
                    WTVal = Wt(J)
                Else
                    WTVal = 1.0#
                End If
                If WTVal > 0.0# Then
                    XVal = X(J)
                    ' X values must match exactly to count as replicates.
                    If XVal = XOld Then
                        ' K = 1 means the run's first point has not been added yet, so a group
                        ' opens only once a second point shares its X. It is seeded with that held
                        ' first point.
                        If K = 1 Then
                            NumGroups = NumGroups + 1
                            GroupN(NumGroups) = 1.0#
                            GC(NumGroups) = WTHigh
                            YB(NumGroups) = YBHigh * WTHigh
                            YY(NumGroups) = YBHigh * YBHigh * WTHigh
                        End If
                        K = 0
                        ' GroupN counts points and drives the degrees of freedom; GC holds their
                        ' summed weight.
                        GroupN(NumGroups) = GroupN(NumGroups) + 1.0#
                        GC(NumGroups) = GC(NumGroups) + WTVal
                        YB(NumGroups) = YB(NumGroups) + Y(J) * WTVal
                        YY(NumGroups) = YY(NumGroups) + Y(J) * Y(J) * WTVal
                    Else
                        XOld = XVal : YBHigh = Y(J) : WTHigh = WTVal : K = 1
                    End If
                End If
            End If
        Next I

        ' Now compute everything
        ' Initialize
        LR.PureErrorSS = 0.0# : LR.LOFSS = 0.0# : LR.PureErrorDF = 0.0#
        ' Only these four fields are reset; the other outputs are written only when their
        ' conditions below hold.
        LR.PureErrorNG = NumGroups

        ' Can we do lack of fit?
        If NumGroups > 0 And LR.MSE > 0.0# Then
            For J = 1 To NumGroups
                LR.PureErrorDF = LR.PureErrorDF + GroupN(J) - 1.0#
                ' Weighted within-group SS is sum(w*y^2) - (sum(w*y))^2 / sum(w). Example: y = 2
                ' and 4 with weight 1 give 20 - 6*6/2 = 2.
                LR.PureErrorSS = LR.PureErrorSS + YY(J) - YB(J) / GC(J) * YB(J)
            Next J
            LR.DFLOF = LR.df - LR.PureErrorDF

            ' Do we still have enough degrees of freedom?
            ' If so then we can compute the lack of fit and pure error F-ratio
            If LR.DFLOF >= 1.0# And LR.PureErrorDF >= 1.0# Then
                LR.LOFSS = LR.SSE - LR.PureErrorSS
                LR.PureErrorMS = LR.PureErrorSS / LR.PureErrorDF
                ' The F-ratio is skipped when pure error exceeds SSE or when it is zero.
                If LR.LOFSS >= 0.0# And LR.PureErrorMS > 0.0# Then
                    LR.LOFMS = LR.LOFSS / LR.DFLOF
                    LR.PureErrorF = LR.LOFMS / LR.PureErrorMS
                    LR.PureErrorPr = 1.0# - MathHelper2.FCumulative(LR.PureErrorF, LR.DFLOF, LR.PureErrorDF)
                End If
            End If
        End If
    End Sub


    Public Sub UpdateMinMax(ByRef I As Integer, ByRef A As Double, ByRef B As Double, ByRef R As Double, ByRef S As Double, ByRef XLow As Double, ByRef XHigh As Double)

        'This sub keeps track of the minimum and maximum values of a variable.
        'This variable may actually be a series of values such as a residual
        'from a multiple group model.

        'I is an index flag. When it is 0, R and S are set to missing and
        '  XLow and XHigh are left unchanged.
        'A and B are the values whose range is being examined.
        'R and S are returned as copies of A and B.
        'XLow and XHigh are returned as the minimum and maximum found for this
        '  group.

        If I <> 0 Then
            R = A : S = B
            ' Missing values are copied to R and S but never widen the range.
            If R <> -1.7E+308 Then
                If R < XLow Then XLow = R
                If R > XHigh Then XHigh = R
            End If
            If S <> -1.7E+308 Then
                If S < XLow Then XLow = S
                If S > XHigh Then XHigh = S
            End If
        Else
            R = -1.7E+308 : S = -1.7E+308
        End If
    End Sub

    Public Sub ComputeEqualVarianceTest(ByRef ColNum1 As Integer, ByRef ColNum2 As Integer, ByRef Y() As Double, ByRef X() As Double, ByRef Alpha As Double, ByRef OneRep As TestResultTypes.EqualVarianceType)

        'Input variables:
        '   ColNum1: the number of rows
        '   ColNum2: the number of groups the rows are split into
        '   Y(): the values that are placed in the groups
        '   X(): the values that determine the order of the rows
        '   Alpha: the significance level
        'Output variables are in OneRep.

        Dim NG As Integer
        Dim NR As Integer
        Dim IRecord() As Integer
        Dim R As Integer
        Dim K As Integer
        Dim J As Integer
        Dim NMax As Integer
        Dim YTemp(,) As Double

        BootstrapLimits.InitializeEqualVariance(OneRep)
        OneRep.Alpha = Alpha

        If ColNum1 < 4 Then Exit Sub
        ' Example: 10 rows in 3 groups gives NR = 3 and 9 rows placed; the loop below gives the
        ' one left over to the first group, so sizes are 4, 3, 3 and NMax = 4.
        NR = CInt(Int(ColNum1 / ColNum2))

        Dim I() As Integer
        ReDim I(ColNum2)
        NG = 0 : NMax = 0
        For R = 1 To ColNum2
            I(R) = NR : NG = NG + NR
        Next R
        For R = 1 To ColNum2
            If NG < ColNum1 Then I(R) = I(R) + 1 : NG = NG + 1
            If I(R) > NMax Then NMax = I(R)
        Next R

        RankUtilities.SortIndices2(ColNum1, X, IRecord)
        ReDim YTemp(ColNum2, NMax)

        K = 0
        ' Each group is a consecutive block of rows in ascending X order.
        For J = 1 To ColNum2
            For R = 1 To I(J)
                K = K + 1
                YTemp(J, R) = Y(IRecord(K))
            Next R
        Next J
        MatrixPrinter.SortRowsAscending(ColNum2, I, YTemp)
        BootstrapLimits.EqualVarianceTest(ColNum2, YTemp, I, OneRep)
    End Sub

    Public Sub ComputeWeightedMoments(ByRef ColNum As Integer, ByRef N As Double, ByRef HistogramMethod As Integer, ByRef Y() As Double, ByRef Yw() As Double, ByRef NBins As Integer, ByRef YC() As Double, ByRef YS() As Double, ByRef Frm As BRAVATRO.PanelFrm)
        Dim XTmp As Double
        Dim XPower As Double
        Dim WVal As Double
        Dim Mean As Double
        Dim YVal As Double
        Dim KB As Integer
        Dim J As Integer

        ' ReDim zeroes YC, so the sums below start from zero, and leaves YS at zero on any early
        ' exit.
        ReDim YS(NBins)
        ReDim YC(NBins)
        N = 0.0#
        If ColNum < 1 Then Exit Sub
        YS(1) = 0.0#

        ' With HistogramMethod 0 Yw is ignored and N is a count; otherwise N is the total of the
        ' positive weights.
        If HistogramMethod = 0 Then
            For J = 1 To ColNum
                If Y(J) <> -1.7E+308 Then
                    Mean = Mean + Y(J)
                    N = N + 1.0#
                End If
            Next J
        Else
            For J = 1 To ColNum
                YVal = Y(J)
                WVal = Yw(J)
                If Not (Y(J) = -1.7E+308) And WVal > 0.0# Then
                    Mean = Mean + YVal * WVal
                    N = N + WVal
                End If
            Next J
        End If
        If N <= 0.0# Then Exit Sub
        Mean = Mean / N
        YS(1) = Mean

        If HistogramMethod = 0 Then
            For J = 1 To ColNum
                If J Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(Frm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(J))
                End If
                If Y(J) <> -1.7E+308 Then
                    XPower = Y(J) - Mean
                    XTmp = XPower
                    ' YC(KB) sums XPower raised to the power KB, weighted by Yw in the weighted
                    ' branch.
                    For KB = 2 To NBins
                        XTmp = XTmp * XPower
                        YC(KB) = YC(KB) + XTmp
                    Next KB
                End If
            Next J
        Else
            For J = 1 To ColNum
                If J Mod 100 = 0 Then AppHelpers.Tick()
                If J Mod 1000 = 0 Then
                    RichTextHelper.AppendNote(Frm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(J))
                End If
                If Not (Y(J) = -1.7E+308) And Yw(J) > 0.0# Then
                    XPower = Y(J) - Mean
                    XTmp = XPower
                    For KB = 2 To NBins
                        XTmp = XTmp * XPower : YC(KB) = YC(KB) + XTmp * Yw(J)
                    Next KB
                End If
            Next J
        End If
        AppHelpers.Tick()
        ' Orders 2 and up are filled only when N exceeds the tolerance; YS(1) already holds the
        ' mean.
        If N > ReportSettings.Tolerance Then
            For KB = 2 To NBins
                YS(KB) = YC(KB) / N
            Next KB
        End If
    End Sub
End Module
End Namespace

Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend Module BootstrapRegression
    ''' <summary>
    ''' The code treats XX as a cross-product matrix where index 0 is the constant, 1 is X and 2 is
    ''' Y, so XX(0,2) acts as the sum of Y and XX(2,2) as the sum of Y squared. Throughout,
    ''' -1.7E+308 marks a statistic as unavailable.
    ''' </summary>
    Public Sub ComputeRegression(ByRef Lr As DemingModel.LinRegType)
        'Crtical Values
        Dim Slope As Double
        If Lr.df > 0 Then
            ' Two-sided critical t, using half of Alpha in each tail.
            Lr.TCrit = Math.Abs(MathHelper2.TCrit(Lr.Alpha / 2, Lr.df))
            ' Band multiplier: the square root of twice the F quantile with 2 numerator degrees of
            ' freedom.
            Lr.Fcrit = Math.Sqrt(Math.Abs(2 * MathHelper2.FInverse(1 - Lr.Alpha / 2, 2, Lr.df)))
        Else
            Lr.TCrit = 0
            Lr.Fcrit = 0
        End If

        Lr.StdBeta(0) = -1.7E+308
        ' P is 2 parameters with an intercept and 1 without. df is supplied by the caller and is
        ' not derived from NP.
        Lr.P = 2 - Lr.NoInt
        Lr.NP = Lr.N - Lr.P
        Lr.NP1 = Lr.N - Lr.P - 1
        If Lr.NoInt = 0 Then
            'Intercept included
            Lr.Det = Lr.XX(0, 0) * Lr.XX(1, 1) - Lr.XX(0, 1) * Lr.XX(1, 0)
            ' When the determinant is at or below the tolerance, no fit statistics are computed
            ' and the fields keep whatever values they held before.
            If Lr.Det > ReportSettings.Tolerance Then
                ' Closed-form inverse of the 2x2 matrix. Example: XX(0,0)=3, XX(0,1)=6, XX(1,1)=14
                ' gives Det=6, XXI(0,0)=14/6, XXI(1,1)=0.5 and XXI(0,1)=-1.
                Lr.XXI(0, 0) = Lr.XX(1, 1) / Lr.Det
                Lr.XXI(1, 1) = Lr.XX(0, 0) / Lr.Det
                Lr.XXI(0, 1) = -Lr.XX(0, 1) / Lr.Det
                Lr.XXI(1, 0) = Lr.XXI(0, 1)

                ' Solves the normal equations by multiplying the inverse by (sum Y, sum XY).
                Lr.Beta(0) = Lr.XXI(0, 0) * Lr.XX(0, 2) + Lr.XXI(0, 1) * Lr.XX(1, 2)
                Lr.Beta(1) = Lr.XXI(0, 1) * Lr.XX(0, 2) + Lr.XXI(1, 1) * Lr.XX(1, 2)

                ' SSM is the correction for the mean, (sum Y)^2/n. SST is the corrected total and
                ' SSE the residual. Each is clamped at zero against rounding.
                Lr.SSM = Lr.XX(0, 2) / Lr.XX(0, 0) * Lr.XX(0, 2)
                If Lr.SSM < 0 Then Lr.SSM = 0
                Lr.SST = Lr.XX(2, 2) - Lr.SSM
                If Lr.SST < 0 Then Lr.SST = 0
                Lr.SSE = Lr.XX(2, 2) - Lr.Beta(0) * Lr.XX(0, 2) _
                    - Lr.Beta(1) * Lr.XX(1, 2)
                If Lr.SSE < 0 Then Lr.SSE = 0
                Lr.SSR = Lr.SST - Lr.SSE

                If Lr.SST > 0 Then
                    Lr.R2 = Lr.SSR / Lr.SST
                Else
                    ' With no variation in Y, the line is taken as a perfect fit.
                    Lr.R2 = 1
                End If
                Lr.Corr = Math.Sign(Lr.Beta(1)) * Math.Sqrt(Math.Abs(Lr.R2))

                If Lr.df > 0 Then
                    Lr.MSE = Lr.SSE / Lr.df
                    Lr.RootMSE = Math.Sqrt(Math.Abs(Lr.MSE))
                    ' CV is left unchanged when the mean of Y is near zero.
                    If Math.Abs(Lr.Mean(2)) > ReportSettings.Tolerance Then Lr.CV = Lr.RootMSE / Lr.Mean(2)
                    Lr.MSEtotal = Lr.SST / Lr.DFT
                    ' Adjusted R-squared, 1-(1-R2)*DFT/df, reported as its absolute value.
                    If Lr.DFT > 0 Then _
                        Lr.RBar = Math.Abs(1 - (1 - Lr.R2) * Lr.DFT / Lr.df)
                    Lr.SDY = Math.Sqrt(Math.Abs(Lr.MSEtotal))
                    'Var(X-Y)
                    Lr.SDX = Lr.XX(1, 1) - Lr.XX(0, 1) / Lr.XX(0, 0) * Lr.XX(0, 1)
                    Lr.SDX = Math.Sqrt(Math.Abs(Lr.SDX / Lr.DFT))

                    ' Coefficient covariance is MSE times the inverse matrix. The diagonal entries
                    ' are forced non-negative.
                    Lr.Vc(0, 0) = Math.Abs(Lr.XXI(0, 0) * Lr.MSE)
                    Lr.Vc(1, 1) = Math.Abs(Lr.XXI(1, 1) * Lr.MSE)
                    Lr.Vc(0, 1) = Lr.XXI(0, 1) * Lr.MSE
                    Lr.Vc(1, 0) = Lr.XXI(1, 0) * Lr.MSE
                    Lr.SeBeta(0) = Math.Sqrt(Math.Abs(Lr.Vc(0, 0)))
                    Lr.SeBeta(1) = Math.Sqrt(Math.Abs(Lr.Vc(1, 1)))
                    If Lr.SDY > 0 Then
                        ' Fits X on Y, then solves that line for Y. Example: X = 1 + 0.5Y becomes
                        ' Y = -2 + 2X. A zero slope is left as it is.
                        Lr.BXY(1) = Lr.Corr * Lr.SDX / Lr.SDY
                        Lr.BXY(0) = Lr.Mean(1) - Lr.Mean(2) * Lr.BXY(1)
                        If Lr.BXY(1) <> 0 Then
                            Lr.BXY(1) = 1 / Lr.BXY(1)
                            Lr.BXY(0) = -Lr.BXY(0) * Lr.BXY(1)
                        End If
                    Else
                        Lr.BXY(1) = 0
                        Lr.BXY(0) = Lr.Mean(1)
                    End If

                    ' The slope is the positive root of C*b^2 - (A-B)*b - C = 0. Example: A=4,
                    ' B=1, C=2 gives (3+5)/4 = 2. The intercept passes the line through the means.
                    If Math.Abs(Lr.AX(3)) > ReportSettings.Tolerance Then
                        Dim A As Double = Lr.AX(4) / (Lr.N - 1)
                        Dim B As Double = Lr.AX(2) / (Lr.N - 1)
                        Dim C As Double = Lr.AX(3) / (Lr.N - 1)
                        Slope = A - B + Math.Sqrt(Math.Abs((A - B) ^ 2 + 4 * C ^ 2))
                        Slope = Slope / (2 * C)
                        Lr.BYX(1) = Slope
                        Lr.BYX(0) = Lr.Mean(2) - Lr.BYX(1) * Lr.Mean(1)
                    Else
                        ' With near-zero C the root would divide by zero, so both values are
                        ' marked unavailable.
                        Lr.BYX(0) = -1.7E+308
                        Lr.BYX(1) = -1.7E+308
                    End If

                    If Lr.SDY > 0 Then
                        Lr.StdBeta(1) = Lr.Beta(1) * Lr.SDX / Lr.SDY
                    End If
                Else
                    'df <= 0
                    Lr.MSE = 0
                End If
            End If
        Else
            'Intercept not included
            Lr.Det = Lr.XX(1, 1)
            ' Without an intercept, the single pivot is the uncorrected sum of X squared, so the
            ' slope is sum XY / sum XX.
            If Lr.Det > ReportSettings.Tolerance Then
                Lr.XXI(1, 1) = 1 / Lr.Det
                Lr.Beta(0) = 0
                Lr.Beta(1) = Lr.XXI(1, 1) * Lr.XX(1, 2)

                Lr.SSM = 0
                ' SST is uncorrected here because the line is forced through the origin.
                Lr.SST = Lr.XX(2, 2)
                Lr.SSE = Lr.XX(2, 2) - Lr.Beta(1) * Lr.XX(1, 2)
                Lr.SSR = Lr.SST - Lr.SSE
                If Lr.SST > 0 Then
                    Lr.R2 = Lr.SSR / Lr.SST
                Else
                    Lr.R2 = 1
                End If

                If Lr.df > 0 Then
                    Lr.MSE = Lr.SSE / Lr.df
                    Lr.RootMSE = Math.Sqrt(Math.Abs(Lr.MSE))
                    If Math.Abs(Lr.Mean(2)) > ReportSettings.Tolerance Then Lr.CV = Lr.RootMSE / Lr.Mean(2)
                    If Lr.DFT > 0 Then _
                        Lr.RBar = Math.Abs(1 - (1 - Lr.R2) * Lr.DFT / Lr.df)
                    Lr.MSEtotal = Lr.SST / Lr.DFT
                    Lr.SDY = Math.Sqrt(Math.Abs(Lr.MSEtotal))
                    ' SDX uses the uncorrected sum of squares, matching the no-intercept model.
                    Lr.SDX = Lr.XX(1, 1)
                    Lr.SDX = Math.Sqrt(Math.Abs(Lr.SDX / Lr.DFT))

                    If Lr.SDY > 0 Then
                        Lr.StdBeta(1) = Lr.Beta(1) * Lr.SDX / Lr.SDY
                    End If

                    Lr.Vc(1, 1) = Lr.XXI(1, 1) * Lr.MSE
                    Lr.SeBeta(1) = Math.Sqrt(Math.Abs(Lr.Vc(1, 1)))
                    If Lr.SDX > 0 Then
                        ' Slope of X on Y through the origin, inverted to give Y in terms of X.
                        Lr.BXY(1) = Lr.XX(1, 2) / Lr.XX(2, 2)
                        If Lr.BXY(1) <> 0 Then
                            Lr.BXY(1) = 1 / Lr.BXY(1)
                        End If
                    Else
                        Lr.BXY(1) = 0
                    End If

                    If Math.Abs(Lr.XX(1, 2)) > ReportSettings.Tolerance Then
                        ' Same quadratic root as the intercept branch, but it uses raw sums
                        ' divided by N, and no intercept is set.
                        Dim A As Double = Lr.XX(2, 2) / Lr.N
                        Dim B As Double = Lr.XX(1, 1) / Lr.N
                        Dim C As Double = Lr.XX(1, 2) / Lr.N
                        Slope = A - B + Math.Sqrt(Math.Abs((A - B) ^ 2 + 4 * C ^ 2))
                        Slope = Slope / (2 * C)
                        Lr.BYX(1) = Slope
                    Else
                        Lr.BYX(1) = -1.7E+308
                    End If
                Else
                    Lr.MSE = 0
                End If
            End If
        End If

        ' Tests only coefficients with a positive standard error. Otherwise every result except
        ' Decision is marked unavailable.
        For I As Integer = 0 To 1
            'Do Hypothesis Tests
            If Lr.SeBeta(I) > 0 Then
                Lr.TValue(I) = Lr.Beta(I) / Lr.SeBeta(I)

                ' Power is computed against a zero null value at level Alpha.
                Lr.Power(I) = MathHelper2.TPower(0, Lr.TValue(I), Lr.df, Lr.Alpha)

                'Prob
                Lr.TProb(I) = 2 * (1 - MathHelper2.TDist(Math.Abs(Lr.TValue(I)), Lr.df))

                ' The decision text depends only on whether the two-sided p-value reaches Alpha.
                If Lr.TProb(I) <= Lr.Alpha Then
                    Lr.Decision(I) = StringTable2.GetText(275725)
                Else
                    Lr.Decision(I) = StringTable2.GetText(275732)
                End If

                'Confidence Limits
                Lr.BetaLCL(I) = Lr.Beta(I) - Lr.TCrit * Lr.SeBeta(I)
                Lr.BetaUCL(I) = Lr.Beta(I) + Lr.TCrit * Lr.SeBeta(I)
            Else
                Lr.BetaLCL(I) = -1.7E+308
                Lr.BetaUCL(I) = -1.7E+308
                Lr.TValue(I) = -1.7E+308
                Lr.TProb(I) = -1.7E+308
                Lr.Power(I) = -1.7E+308
            End If
        Next I

        ' With no intercept, its standardized coefficient and standard error are marked
        ' unavailable after the test loop.
        If Lr.NoInt = 1 Then
            Lr.StdBeta(0) = -1.7E+308
            Lr.SeBeta(0) = -1.7E+308
        End If

        'F-test
        If Lr.MSE > 0 Then
            ' The F ratio has 1 numerator degree of freedom because only the slope is tested, and
            ' FProb is its upper tail.
            Lr.FRatio = Lr.SSR / Lr.MSE
            Lr.FProb = 1 - MathHelper2.FDist(Lr.FRatio, 1, Lr.df)
        Else
            Lr.FRatio = 0
            Lr.FProb = 1 - MathHelper2.FDist(Lr.FRatio, 1, Lr.df)
        End If
    End Sub

    ''' <summary>
    ''' Calls ExportHelpers.ApplyRowValues with the row bounds and Datarray, then reads the two
    ''' variables into VArray positions 1 and 2. A column index of zero or less means no weight or
    ''' no frequency column, and 1 is used instead.
    ''' </summary>
    Public Sub ReadRowValues(ByRef C1 As Integer, ByRef C2 As Integer, ByRef ColumnArray() As ValueModule.ValueType, ByRef Datarray() As Object, ByRef V1Col As Integer, ByRef V2Col As Integer, ByRef WCol As Integer, ByRef FCol As Integer, ByRef R1 As Double, ByRef R2 As Double, ByRef W As Double, ByRef F As Double, ByRef VArray() As Double)

        Dim L1 As Integer
        Call ExportHelpers.ApplyRowValues(C1, C2, ColumnArray, Datarray, L1)

        R1 = CDbl(Datarray(V1Col))
        R2 = CDbl(Datarray(V2Col))
        VArray(1) = R1
        VArray(2) = R2

        If WCol > 0 Then
            W = CDbl(Datarray(WCol))
            If W < 0 Then W = 0
            ' Weights are truncated to whole numbers after negatives are clamped. For example, 2.7
            ' becomes 2 and -1 becomes 0.
            W = Int(W)
        Else
            W = 1
        End If

        If FCol > 0 Then
            F = CDbl(Datarray(FCol))
            ' Frequencies are clamped at zero but are not truncated.
            If F < 0 Then F = 0
        Else
            F = 1
        End If

        ' A zero in either weight or frequency zeroes both, so the row counts in neither.
        If F = 0 Then W = 0
        If W = 0 Then F = 0
    End Sub

    ''' <summary>
    ''' Ranks X and Y with 1-based arrays, gives tied values their mean rank, and returns the
    ''' Pearson correlation of the ranks. Weights W apply only when NoInt is nonzero; otherwise
    ''' every row weighs 1.
    ''' </summary>
    Public Sub ComputeRankCorrelation(ByRef Nobs As Integer, ByRef NoInt As Integer, ByRef X() As Double, ByRef Y() As Double, ByRef W() As Double, ByRef Corr As Double)

        '********* get ranks ****************************

        'Rank X() and Y() data saving index and mean ranks
        Dim IsortX(Nobs) As Integer
        Dim IsortY(Nobs) As Integer
        Dim R(Nobs) As Integer
        Dim MRX(Nobs) As Double
        Dim MRY(Nobs) As Double
        ' The tie grouping below relies on IsortX and IsortY listing observation indices in sorted
        ' order of their values.
        Call RankUtilities.SortIndices2(Nobs, X, IsortX)
        Call RankUtilities.SortIndices2(Nobs, Y, IsortY)
        Dim XI As Integer
        Dim YI As Integer
        Dim J As Integer
        Dim EndX As Double
        Dim EndY As Double
        Dim SW As Double
        Dim I As Integer
        Dim EndXI As Integer
        Dim EndYI As Integer
        Dim SWY As Double
        Dim CX As Double
        Dim CY As Double
        Dim NX As Double
        Dim NY As Double
        Dim IX As Double
        Dim IY As Double
        Dim SX As Double
        Dim SY As Double
        Dim WTERM As Double
        Dim SXX As Double
        Dim SYY As Double
        Dim SXY As Double
        Dim A As Double
        Dim B As Double

        'Rank X
        Call RankUtilities.SortIndices(0, Nobs, IsortY, R)
        Call AppHelpers.Tick()
        ' The sentinel makes the first value start a new group. EndXI=-1 with XI=1 makes the first
        ' flush loop run zero times.
        EndX = -1.7E+308
        EndY = -1.7E+308
        EndXI = -1
        EndYI = -1
        XI = 1
        YI = 1
        SX = 0
        SY = 0
        SW = 0
        SWY = 0
        CX = 0
        NX = 0
        CY = 0
        NY = 0
        ' IX counts positions passed so far, CX sums the positions in the current tie group and NX
        ' counts its members. Example: sorted X 5,7,7,9 gives ranks 1, 2.5, 2.5 and 4.
        For I = 1 To Nobs
            If EndX = X(IsortX(I)) Then
                EndXI = I
                CX = CX + IX + 1
                NX = NX + 1
                IX = IX + 1
            Else
                For J = XI To EndXI
                    MRX(IsortX(J)) = CX / NX
                    If NoInt = 0 Then
                        WTERM = 1
                    Else
                        WTERM = W(IsortX(J))
                    End If
                    SX = SX + WTERM * MRX(IsortX(J))
                    SW = SW + WTERM
                Next J

                XI = I
                EndXI = I
                CX = IX + 1
                NX = 1
                IX = IX + 1
                EndX = X(IsortX(I))
            End If

            ' The last group has no following value to trigger its flush, so it is flushed here.
            If I = Nobs Then
                For J = XI To EndXI
                    MRX(IsortX(J)) = CX / NX
                    If NoInt = 0 Then
                        WTERM = 1
                    Else
                        WTERM = W(IsortX(J))
                    End If
                    SX = SX + WTERM * MRX(IsortX(J))
                    SW = SW + WTERM
                Next J
            End If
            ' Y is ranked in the same pass with its own counters.
            If EndY = Y(IsortY(I)) Then
                EndYI = I
                CY = CY + 1 + IY
                NY = NY + 1
                IY = IY + 1
            Else
                For J = YI To EndYI
                    MRY(IsortY(J)) = CY / NY
                    If NoInt = 0 Then
                        WTERM = 1
                    Else
                        WTERM = W(IsortY(J))
                    End If
                    SY = SY + WTERM * MRY(IsortY(J))
                    SWY = SWY + WTERM
                Next J

                YI = I
                EndYI = I
                CY = IY + 1
                NY = 1
                IY = IY + 1
                EndY = Y(IsortY(I))
            End If
            If I = Nobs Then
                For J = YI To EndYI
                    MRY(IsortY(J)) = CY / NY
                    If NoInt = 0 Then
                        WTERM = 1
                    Else
                        WTERM = W(IsortY(J))
                    End If
                    SY = SY + WTERM * MRY(IsortY(J))
                    SWY = SWY + WTERM
                Next J
            End If
        Next I

        ' Converts the weighted rank sums to weighted mean ranks.
        If SW > 0 Then SX = SX / SW
        If SWY > 0 Then SY = SY / SWY

        SXX = 0
        SYY = 0
        SXY = 0

        For I = 1 To Nobs
            If NoInt = 0 Then
                WTERM = 1
            Else
                WTERM = W(I)
            End If

            A = MRX(I) - SX
            B = MRY(I) - SY
            SXX = SXX + A * A * WTERM
            SYY = SYY + B * B * WTERM
            SXY = SXY + A * B * WTERM
        Next I

        ' If either rank spread is near zero, the correlation is reported as 0.
        If Math.Abs(SYY * SXX) >= 0.000001 Then
            Corr = SXY / Math.Sqrt(SXX * SYY)
        Else
            Corr = 0
        End If
        Return
    End Sub

    ''' <summary>
    ''' Sets 24 output items. Item 18, the equation, takes two columns when an intercept is fitted
    ''' and one otherwise. Any layout error from StorageHelper.ReadStorageLayout moves into
    ''' FormError, and ErrStr is cleared.
    ''' </summary>
    Public Sub InitializeSetup(ByRef L As DemingModel.LinRegType, ByRef IDX() As PlotData.VariableInfo, ByRef IDy() As String)

        'Set up Screen Variables for Equation Output
        L.S.NumSV = 24
        L.S.IDstr = StringTable2.GetText(977362)
        L.S.RtOffset = 24
        L.S.FirstCol = 129
        L.S.DesCol = 130

        ReDim L.S.NCols(L.S.NumSV)
        For I As Integer = 1 To L.S.NumSV
            Select Case I
                Case 18
                    'Equation
                    If L.NoInt = 0 Then
                        L.S.NCols(I) = 2
                    Else
                        L.S.NCols(I) = 1
                    End If
                Case Else
                    L.S.NCols(I) = 1
            End Select
        Next I
        Call StorageHelper.ReadStorageLayout(L.S, IDy, IDX)


        If Len(L.S.ErrStr) > 0 Then
            L.FormError = L.S.ErrStr
            L.S.ErrStr = ""
        End If
    End Sub

    Public Sub AllocateArrays(ByRef L As DemingModel.LinRegType)

        ' ReDim without Preserve also clears earlier results. Coefficient arrays span 0 to 1,
        ' per-variable arrays span 0 to 2, and XX is 3x3 for the constant, X and Y.
        ReDim L.AX(4)
        ReDim L.Axx(4)
        ReDim L.Beta(1)
        ReDim L.BXY(1)
        ReDim L.BYX(1)
        ReDim L.BetaLCL(1)
        ReDim L.BetaUCL(1)
        ReDim L.Decision(1)
        ReDim L.Max(2)
        ReDim L.Mean(2)
        ReDim L.Min(2)
        ReDim L.Power(1)
        ReDim L.SeBeta(1)
        ReDim L.StdBeta(1)
        ReDim L.XX(2, 2)
        ReDim L.XXI(1, 1)
        ReDim L.TValue(1)
        ReDim L.TProb(1)
        ReDim L.Vc(1, 1)
    End Sub

End Module
End Namespace

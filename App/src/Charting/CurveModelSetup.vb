' Builds starting estimates for the parameters of a curve-fitting model chosen by
' FT.FPT.ModelType. SetInitialEstimates clears and sizes the parameter arrays of FG and fills the
' model text fields for the chosen case. It then calls MapParameterBounds to load each parameter's
' bounds and start settings from FT.Bound. Next it derives starting values in a local Beta array,
' either from the data range in FT.FPT or from observations picked by FindReferencePoints,
' FindNearestObservations or MeanOfY, and lets SetParameterVector override them with user start
' values. Every helper that scans FG.D treats an X or Y equal to -1.7E+308 as an unusable
' observation.
Imports System.Math

Namespace Charting
Module CurveModelSetup

    ''' <summary>
    ''' For parameters 1 to FG.NumParms, marks the parameter as bounded, gives it a one-letter name
    ''' and copies lower, upper and start settings from the FT.Bound entry with that name. On the
    ''' first name with no entry it stores an error text in FT.FPT.FormError, sets ErrFlag to 1 and
    ''' returns, so later parameters stay unfilled. The FG arrays must already be sized to at least
    ''' NumParms, which SetInitialEstimates does with ReDim before any call.
    ''' </summary>
    Public Sub MapParameterBounds(ByRef Ndx As Integer, ByRef FT As CurveFit.CFitType, ByRef FG As CurveFit.CFGroupType, ByRef ErrFlag As Integer)
        Dim J, M As Integer

        ' Reset first so callers can simply test the flag for 1 after the call.
        ErrFlag = 0
        For J = 1 To FG.NumParms
            FG.FBnd(J) = 1
            ' Names follow the capital letters by position: J = 1 gives "A", J = 3 gives "C".
            FG.BName(J) = CStr(Chr(J + 64))
            ' Ndx keeps the index of the last match after return.
            Ndx = 0
            ' Only the first ten bound entries are searched, and the first entry with a matching
            ' name wins if a name appears twice.
            For M = 1 To 10
                If FG.BName(J) = FT.Bound(M).Parm Then
                    Ndx = M
                    Exit For
                End If
            Next M
            ' The error text is a table message followed by the missing letter; parameters before
            ' J keep the values already copied.
            If (Ndx = 0) Then
                FT.FPT.FormError = StringTable2.GetText(828603) & FG.BName(J)
                ErrFlag = 1
                Exit Sub
            End If
            With FT.Bound(Ndx)
                FG.LBnd(J) = .Lower
                FG.UBnd(J) = .Upper
                FG.SVFlag(J) = .StartFlag
                FG.SV(J) = .Start
            End With
        Next J
    End Sub

    ''' <summary>
    ''' Returns the mean of the Y values of the observations not marked -1.7E+308, or 0 if none.
    ''' </summary>
    Private Function MeanOfY(ByRef FG As CurveFit.CFGroupType) As Double
        Dim J, N As Integer
        Dim S As Double
        For J = 1 To FG.NumObs
            ' A point is skipped when either coordinate carries the marker, so the mean uses the
            ' same points as the other helpers.
            If (FG.D(J).XTran <> -1.7E+308) And (FG.D(J).YTran <> -1.7E+308) Then
                S = S + FG.D(J).YTran
                N = N + 1
            End If
        Next J
        ' Guards the division when no point is usable, including NumObs = 0.
        If (N > 0) Then
            Return S / N
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Picks three observations that are usable where possible: the last one, one near the middle
    ''' and one near the start. Results come back through the ByRef arguments. SetInitialEstimates
    ''' passes them so that Y2/X2 hold the middle point, Y1/X1 the first and Y3/X3 the last. Each
    ''' walk can stop on a marked point when it runs out of room, so callers still compare the
    ''' results with -1.7E+308. After return NoObs holds the index of the first point.
    ''' </summary>
    Public Sub FindReferencePoints(ByRef YMid As Double, ByRef XMid As Double, ByRef YFirst As Double, ByRef XFirst As Double, ByRef YLast As Double, ByRef XLast As Double, ByRef NoObs As Integer, ByRef FG As CurveFit.CFGroupType)
        ' Walks backward from the last observation past marked points, stopping at index 1 even if
        ' that one is marked too.
        YLast = FG.D(FG.NumObs).YTran
        XLast = FG.D(FG.NumObs).XTran
        NoObs = FG.NumObs
        While (YLast = -1.7E+308 Or XLast = -1.7E+308) And NoObs > 1
            NoObs = NoObs - 1
            YLast = FG.D(NoObs).YTran
            XLast = FG.D(NoObs).XTran
        End While

        ' The middle index rounds NumObs / 2 half up. NumObs = 7 gives Int(4.0) = 4. NumObs = 6
        ' gives Int(3.5) = 3. The walk then moves forward, no further than NumObs.
        NoObs = CInt(Int(FG.NumObs / 2 + 0.5))
        YMid = FG.D(NoObs).YTran
        XMid = FG.D(NoObs).XTran
        While (YMid = -1.7E+308 Or XMid = -1.7E+308) And NoObs < FG.NumObs
            NoObs = NoObs + 1
            YMid = FG.D(NoObs).YTran
            XMid = FG.D(NoObs).XTran
        End While

        YFirst = FG.D(1).YTran
        XFirst = FG.D(1).XTran
        NoObs = 1
        ' The first point is searched only up to the middle index. With NumObs = 7 it stops at
        ' index 4, so it comes from the first half of the data.
        While (YFirst = -1.7E+308 Or XFirst = -1.7E+308) And NoObs < Int(FG.NumObs / 2 + 0.5)
            NoObs = NoObs + 1
            YFirst = FG.D(NoObs).YTran
            XFirst = FG.D(NoObs).XTran
        End While
    End Sub

    ''' <summary>
    ''' Sets target X values at 1/2, 1/3 and 2/3 of the transformed X range (X2, X1 and X3) and
    ''' returns in Y2, Y1 and Y3 the Y of the usable observation nearest each target. Xin and Yin
    ''' end holding the last observation read. X2, X1 and X3 stay the computed targets, not
    ''' observation X values.
    ''' </summary>
    Public Sub FindNearestObservations(ByRef MinX As Double, ByRef MinY As Double, ByRef MinYt As Double, ByRef Y2 As Double, ByRef Y1 As Double, ByRef Y3 As Double, ByRef Yin As Double, ByRef X2 As Double, ByRef X1 As Double, ByRef X3 As Double, ByRef Xin As Double, ByRef SPAN As Double, ByRef FT As CurveFit.CFitType, ByRef FG As CurveFit.CFGroupType)
        Dim J As Integer

        SPAN = FT.FPT.XTranMax - FT.FPT.XTranMin
        X2 = FT.FPT.XTranMin + SPAN / 2
        X1 = FT.FPT.XTranMin + SPAN / 3
        X3 = FT.FPT.XTranMin + SPAN * 0.666667

        ' Defaults used when no observation is close enough: the Y-range midpoint, the minimum and
        ' the maximum.
        Y2 = (FT.FPT.YTranMin + FT.FPT.YTranMax) / 2
        Y1 = FT.FPT.YTranMin
        Y3 = FT.FPT.YTranMax

        ' Initial distances are the target's distance to a range end: SPAN/2, SPAN/3 and about
        ' SPAN/3. An observation replaces a default only if it is strictly closer. With X from 0
        ' to 12 the targets are 6, 4 and about 8, and the starting distances are 6, 4 and about 4.
        MinX = Abs(X2 - FT.FPT.XTranMin)
        MinY = Abs(X1 - FT.FPT.XTranMin)
        MinYt = Abs(X3 - FT.FPT.XTranMax)

        For J = 1 To FG.NumObs
            Xin = FG.D(J).XTran
            Yin = FG.D(J).YTran
            If (Xin <> -1.7E+308) And (Yin <> -1.7E+308) Then
                ' Strict comparison keeps the earliest observation on ties. One observation can
                ' become the nearest for several targets: x = 5 in the example is 1 from 6 and 1
                ' from 4.
                If Abs(Xin - X2) < MinX Then
                    Y2 = Yin
                    MinX = Abs(Xin - X2)
                End If
                If Abs(Xin - X1) < MinY Then
                    Y1 = Yin
                    MinY = Abs(Xin - X1)
                End If
                If Abs(Xin - X3) < MinYt Then
                    Y3 = Yin
                    MinYt = Abs(Xin - X3)
                End If
            End If
        Next J
    End Sub

    ''' <summary>
    ''' Puts the user's start values into Beta: parameter J (1 to FG.NumParms) whose SVFlag is set
    ''' takes FG.SV(J) in place of the computed start.
    ''' </summary>
    Public Sub SetParameterVector(ByRef FG As CurveFit.CFGroupType, ByRef Beta() As Double)
        Dim J As Integer
        ' Must run after MapParameterBounds for the same NumParms. Otherwise SVFlag and SV still
        ' hold the zeros left by ReDim, and no override happens.
        For J = 1 To FG.NumParms
            If FG.SVFlag(J) <> 0 Then Beta(J) = FG.SV(J)
        Next J
    End Sub

    ''' <summary>
    ''' Main entry. Dispatches on ModelType to fill model text fields, load bounds and compute
    ''' starting parameter values, then for built-in models labels the model text and publishes Beta
    ''' into FG.Beta. If a bounds lookup fails it returns early with FT.FPT.FormError set, and the
    ''' closing block is skipped.
    ''' </summary>
    Public Sub SetInitialEstimates(ByRef FT As CurveFit.CFitType, ByRef FG As CurveFit.CFGroupType)
        ' Beta runs from 0 to MaxBetas and index 0 is never used. The closing copy reads Beta(1)
        ' to Beta(10), so MaxBetas has to be at least 10.
        Dim Beta(FT.MaxBetas) As Double
        ' ReDim without Preserve clears every per-parameter array, so bounds, starts and estimates
        ' from a previous model never carry over.
        ReDim FG.BName(FT.MaxBetas)
        ReDim FG.Beta(FT.MaxBetas)
        ReDim FG.FBeta(FT.MaxBetas)
        ReDim FG.FBnd(FT.MaxBetas)
        ReDim FG.LBnd(FT.MaxBetas)
        ReDim FG.UBnd(FT.MaxBetas)
        ReDim FG.SV(FT.MaxBetas)
        ReDim FG.SVFlag(FT.MaxBetas)
        Dim MinX, MinY, MinYt As Double
        Dim V, I, Ndx As Integer
        Dim Z, R As Double
        Dim NoObs As Integer
        Dim X1, X2, X3, Y1, Y2, Y3 As Double
        Dim XMidPt, XLowPt, XHighPt, YMidPt, YLowPt, YHighPt As Double
        Dim Xin, Yin, SPAN, SPAN2 As Double
        Dim X12, X13, XMin, YtMin, YtMid As Double
        Dim Ymean As Double

        Select Case FT.FPT.ModelType
        ' User-defined formula: ParseFormula works on FT and FG. No Beta is computed here, and the
        ' closing block is skipped because ModelType is 0.
        Case 0
            CurveFitMath.ParseFormula(FT, FG)
            ' Formulas longer than 25 characters get a fixed table text as the plot label in place
            ' of the formula itself.
            If (Len(FT.FPT.Model) > 25) Then
                FT.FPT.PlotModel = StringTable2.GetText(828694)
            Else
                FT.FPT.PlotModel = FT.FPT.Model
            End If
            FG.Model = FT.FPT.Model
        Case 1
            FG.Model = StringTable2.GetText(828719)
            FG.Mdl = StringTable2.GetText(828734)
            FT.FPT.PlotModel = StringTable2.GetText(828757)
            FG.NumParms = 2
            ' Bounds are loaded before the starts are computed. If a name is missing, V is 1 and
            ' the early return leaves FG.Beta at the ReDim zeros and FG.Model without the axis
            ' labels added at the end.
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' Slope of the line joining (XTranMin, YTranMin) and (XTranMax, YTranMax), with 0 used
            ' when the X range is empty.
            If (FT.FPT.XTranMax - FT.FPT.XTranMin) <> 0 Then
                Beta(2) = ((FT.FPT.YTranMax - FT.FPT.YTranMin) / (FT.FPT.XTranMax - FT.FPT.XTranMin))
            Else
                Beta(2) = 0
            End If
            ' The intercept makes the line pass through (XTranMax, YTranMax). For X from 0 to 10
            ' and Y from 2 to 22, the slope is 2 and the intercept is 22 - 20 = 2.
            Beta(1) = FT.FPT.YTranMax - Beta(2) * FT.FPT.XTranMax
            SetParameterVector(FG, Beta)
        Case 2
            FG.Model = StringTable2.GetText(828784)
            FG.Mdl = StringTable2.GetText(828815)
            FT.FPT.PlotModel = StringTable2.GetText(512701)
            FG.NumParms = 3
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            If (FT.FPT.XTranMax - FT.FPT.XTranMin) <> 0 Then
                Beta(2) = ((FT.FPT.YTranMax - FT.FPT.YTranMin) / (FT.FPT.XTranMax - FT.FPT.XTranMin))
            Else
                Beta(2) = 0
            End If
            Beta(1) = FT.FPT.YTranMax - Beta(2) * FT.FPT.XTranMax
            ' The extra parameter starts at 0.
            Beta(3) = 0
            SetParameterVector(FG, Beta)
        Case 3
            FG.Model = StringTable2.GetText(828862)
            FG.Mdl = StringTable2.GetText(828909)
            FT.FPT.PlotModel = StringTable2.GetText(512720)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            If (FT.FPT.XTranMax - FT.FPT.XTranMin) <> 0 Then
                Beta(2) = (FT.FPT.YTranMax - FT.FPT.YTranMin) / (FT.FPT.XTranMax - FT.FPT.XTranMin)
            Else
                Beta(2) = 0
            End If

            Beta(1) = FT.FPT.YTranMax - Beta(2) * FT.FPT.XTranMax
            ' Beta(4) is not assigned here and keeps its Dim value of 0.
            Beta(3) = 0
            SetParameterVector(FG, Beta)
        Case 4
            FG.Model = StringTable2.GetText(828976)
            FG.Mdl = StringTable2.GetText(829015)
            FT.FPT.PlotModel = StringTable2.GetText(829066)
            FG.NumParms = 3
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' Starts are fixed apart from the first, which takes the top of the Y range; the same
            ' pattern runs through Case 7 with more zero parameters.
            Beta(1) = FT.FPT.YTranMax
            Beta(2) = 0.1
            Beta(3) = 0
            SetParameterVector(FG, Beta)
        Case 5
            FG.Model = StringTable2.GetText(829095)
            FG.Mdl = StringTable2.GetText(829166)
            FT.FPT.PlotModel = StringTable2.GetText(829265)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            Beta(1) = FT.FPT.YTranMax
            Beta(2) = 0.1
            Beta(3) = 0
            Beta(4) = 0
            SetParameterVector(FG, Beta)
        Case 6
            FG.Model = StringTable2.GetText(829294)
            FG.Mdl = StringTable2.GetText(829397)
            FT.FPT.PlotModel = StringTable2.GetText(829545)
            FG.NumParms = 7
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            Beta(1) = FT.FPT.YTranMax
            Beta(2) = 0.1
            Beta(3) = 0
            Beta(4) = 0
            Beta(5) = 0
            Beta(6) = 0
            Beta(7) = 0
            SetParameterVector(FG, Beta)
        Case 7
            FG.Model = StringTable2.GetText(829574)
            FG.Mdl = StringTable2.GetText(829710)
            FT.FPT.PlotModel = StringTable2.GetText(829906)
            FG.NumParms = 9
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            Beta(1) = FT.FPT.YTranMax
            Beta(2) = 0.1
            Beta(3) = 0
            Beta(4) = 0
            Beta(5) = 0
            Beta(6) = 0
            Beta(7) = 0
            Beta(8) = 0
            Beta(9) = 0
            SetParameterVector(FG, Beta)
        Case 8
            FG.Model = StringTable2.GetText(829935)
            FG.Mdl = StringTable2.GetText(829954)
            FT.FPT.PlotModel = StringTable2.GetText(829989)
            FG.NumParms = 2
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            Beta(1) = FT.FPT.YTranMax
            ' Example: YTranMax = 12 gives starts 12 and 4.
            Beta(2) = Beta(1) / 3
            SetParameterVector(FG, Beta)
        Case 9
            FG.Model = StringTable2.GetText(830022)
            FG.Mdl = StringTable2.GetText(830045)
            FT.FPT.PlotModel = StringTable2.GetText(830076)
            FG.NumParms = 2
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' Y2/X2 receive the middle point, Y1/X1 the first point and Y3/X3 the last point.
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' Both points must be usable and have nonzero Y so that the reciprocals exist.
            ' Otherwise both starts fall back to 1.
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) And (X2 <> -1.7E+308) And (X1 <> -1.7E+308) And (Y2 <> 0) And (Y1 <> 0) Then
                ' Fits a straight line to 1/Y against X through the two points. First (1, 0.5) and
                ' middle (3, 0.25) give 1/Y of 2 and 4, slope 1 and intercept 4 - 3 = 1.
                Y2 = 1 / Y2
                Y1 = 1 / Y1
                If (X2 <> X1) Then
                    Beta(2) = (Y2 - Y1) / (X2 - X1)
                    Beta(1) = Y2 - Beta(2) * X2
                Else
                    Beta(1) = 1
                    Beta(2) = 1
                End If
            Else
                Beta(1) = 1
                Beta(2) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 10
            FG.Model = StringTable2.GetText(830097)
            FG.Mdl = StringTable2.GetText(830130)
            FT.FPT.PlotModel = StringTable2.GetText(830175)
            FG.NumParms = 3
            ' The exponent defaults to 1 before any text start values are read.
            Beta(3) = 1
            ' These are the text start fields of FT.FPT, parsed with MathHelper.ParseIntegerPart.
            ' Beta(1) and Beta(2) set from them are replaced below on every path, so only Beta(3)
            ' carries through.
            If (Len(FT.FPT.SV(1)) > 0) Then
                Beta(1) = MathHelper.ParseIntegerPart(FT.FPT.SV(1))
            End If
            If (Len(FT.FPT.SV(2)) > 0) Then
                Beta(2) = MathHelper.ParseIntegerPart(FT.FPT.SV(2))
            End If
            If (Len(FT.FPT.SV(3)) > 0) Then
                Beta(3) = MathHelper.ParseIntegerPart(FT.FPT.SV(3))
            End If
            ' A zero exponent is replaced by 1; Y ^ 0 would give 1 at both points and a flat line.
            If (Beta(3) = 0) Then
                Beta(3) = 1
            End If
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' Positive Y keeps Y ^ (-Beta(3)) real for a fractional exponent. With Beta(3) = 2, Y2
            ' = 0.5 becomes 4.
            If (Y2 > 0 And Y1 > 0) And (X2 <> -1.7E+308) And (X1 <> -1.7E+308) Then
                Y2 = Y2 ^ (-Beta(3))
                Y1 = Y1 ^ (-Beta(3))
                If (X2 <> X1) Then
                    Beta(2) = (Y2 - Y1) / (X2 - X1)
                    Beta(1) = Y2 - Beta(2) * X2
                Else
                    Beta(1) = 1
                    Beta(2) = 1
                End If
            Else
                Beta(1) = 1
                Beta(2) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 11
            FG.Model = StringTable2.GetText(830208)
            FG.Mdl = StringTable2.GetText(830235)
            FT.FPT.PlotModel = StringTable2.GetText(830274)
            FG.NumParms = 3
            ' Same reciprocal-line start as Case 9, with the third parameter starting at 1.
            Beta(3) = 1
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) And (X2 <> -1.7E+308) And (X1 <> -1.7E+308) And (Y2 <> 0) And (Y1 <> 0) Then
                Y2 = 1 / Y2
                Y1 = 1 / Y1
                If (X2 <> X1) Then
                    Beta(2) = (Y2 - Y1) / (X2 - X1)
                    Beta(1) = Y2 - Beta(2) * X2
                Else
                    Beta(1) = 1
                    Beta(2) = 1
                End If
            Else
                Beta(1) = 1
                Beta(2) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 12
            FG.Model = StringTable2.GetText(830309)
            FG.Mdl = StringTable2.GetText(830352)
            FT.FPT.PlotModel = StringTable2.GetText(830405)
            FG.NumParms = 3
            Beta(3) = 0
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' Unlike Case 9, a zero Y does not force the fallback; its reciprocal is taken as 100
            ' instead.
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) And (X2 <> -1.7E+308) And (X1 <> -1.7E+308) Then
                If (Y2 <> 0) Then
                    Y2 = 1 / Y2
                Else
                    Y2 = 100
                End If
                If (Y1 <> 0) Then
                    Y1 = 1 / Y1
                Else
                    Y1 = 100
                End If
                If (X2 <> X1) Then
                    Beta(2) = (Y2 - Y1) / (X2 - X1)
                    Beta(1) = Y2 - Beta(2) * X2
                Else
                    Beta(1) = 1
                    Beta(2) = 1
                End If
            Else
                Beta(1) = 1
                Beta(2) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 13
            FG.Model = StringTable2.GetText(830422)
            FG.Mdl = StringTable2.GetText(830451)
            FT.FPT.PlotModel = StringTable2.GetText(533355)
            FG.NumParms = 2
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' Only the Y values are checked here. Math.Log gives negative infinity for 0 and NaN
            ' for a negative value, and those results flow into the starts.
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) Then
                Z = Log(Y2)
                R = Log(Y1)
                If (X2 <> X1) Then
                    ' Beta(1) is the slope of ln Y against X, and Beta(2) = slope * X2 - ln Y2,
                    ' the negative of that line's intercept. Points (0, 1) and (2, e^2) give slope
                    ' 1 and Beta(2) = 2 - 2 = 0.
                    Beta(1) = (Z - R) / (X2 - X1)
                    Beta(2) = Beta(1) * X2 - Z
                Else
                    Beta(1) = 1
                    Beta(2) = 0
                End If
            Else
                Beta(1) = 1
                Beta(2) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 14
            FG.Model = StringTable2.GetText(830488)
            FG.Mdl = StringTable2.GetText(830531)
            FT.FPT.PlotModel = StringTable2.GetText(830586)
            FG.NumParms = 3
            ' Beta(1) is set before the bounds lookup and serves as the scale for Y below.
            Beta(1) = FT.FPT.YTranMax
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) And (X2 <> -1.7E+308) And (X1 <> -1.7E+308) And (Beta(1) <> 0) Then
                ' Y is divided by the scale, and the fraction must be under 1 for Log(1 - Z). A
                ' point equal to YTranMax therefore fails the test and takes the fallback.
                Z = Y2 / Beta(1)
                R = Y1 / Beta(1)
                If (Z < 1) And (R < 1) Then
                    ' -ln(1 - Y/Beta(1)) is fitted as a line in X. Beta(2) is its slope and
                    ' Beta(3) the X where it crosses zero. Beta(1) = 10 with (0, 0) and (4, 8.65)
                    ' gives 0 and 2, slope 0.5 and Beta(3) = 4 - 2/0.5 = 0.
                    Z = -Log(1 - Z)
                    R = -Log(1 - R)
                    If (X2 <> X1) Then
                        Beta(2) = (Z - R) / (X2 - X1)
                        If (Beta(2) <> 0) Then
                            Beta(3) = X2 - (Z / Beta(2))
                        Else
                            Beta(2) = 1
                            Beta(3) = 0
                        End If
                    Else
                        Beta(2) = 1
                        Beta(3) = 0
                    End If
                Else
                    Beta(2) = 1
                    Beta(3) = 0
                End If
            Else
                Beta(2) = 1
                Beta(3) = 0
            End If
            SetParameterVector(FG, Beta)
        Case 15
            FG.Model = StringTable2.GetText(830613)
            FG.Mdl = StringTable2.GetText(830652)
            FT.FPT.PlotModel = StringTable2.GetText(830703)
            FG.NumParms = 3
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' The mean of the usable Y values is the first start and the level the curve is
            ' measured from.
            Ymean = MeanOfY(FG)
            Beta(1) = Ymean
            ' Z and R are the relative distances of the middle and first Y from the mean. A zero Y
            ' is replaced by 0.01 in the divisor.
            If (Y2 <> 0) Then
                Z = Abs((Beta(1) / Abs(Y2)) - 1)
            Else
                Z = Abs(Beta(1) / 0.01 - 1)
            End If
            If (Y1 <> 0) Then
                R = Abs(Beta(1) / Abs(Y1) - 1)
            Else
                R = Abs(Beta(1) / 0.01 - 1)
            End If
            ' The logs need Z and R positive. Points equal to the mean, zero Y, equal X or marked
            ' values take the fallback of 1 and 1.
            If (Z > 0) And (R > 0) And (Y2 <> -1.7E+308) And (Y2 <> 0) And (X2 <> X1) And (Y1 <> 0) And (X2 <> -1.7E+308) And (Y2 <> Ymean) And (Y1 <> Ymean) Then
                ' Fits Z = Beta(2) * Exp(-Beta(3) * X). Mean 10, Y1 = 5 at X1 = 0 and Y2 = 8 at X2
                ' = 2 give R = 1 and Z = 0.25. Then Beta(3) = (0 + 1.386) / 2 = 0.693 and Beta(2)
                ' = Exp(-1.386 + 1.386) = 1.
                Y2 = Log(Z)
                Y1 = Log(R)
                Beta(3) = (Y1 - Y2) / (X2 - X1)
                Beta(2) = Exp(Y2 + Beta(3) * X2)
            Else
                Beta(2) = 1
                Beta(3) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 16
            FG.Model = StringTable2.GetText(830726)
            FG.Mdl = StringTable2.GetText(830777)
            FT.FPT.PlotModel = StringTable2.GetText(830848)
            FG.NumParms = 4
            ' Same start as Case 15, with the fourth parameter starting at 0.
            Beta(4) = 0
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            Ymean = MeanOfY(FG)
            Beta(1) = Ymean
            If (Y2 <> 0) Then
                Z = Abs((Beta(1) / Abs(Y2)) - 1)
            Else
                Z = Abs(Beta(1) / 0.01 - 1)
            End If
            If (Y1 <> 0) Then
                R = Abs(Beta(1) / Abs(Y1) - 1)
            Else
                R = Abs(Beta(1) / 0.01 - 1)
            End If
            If (Z > 0) And (R > 0) And (Y2 <> -1.7E+308) And (Y2 <> 0) And (X2 <> X1) And (Y1 <> 0) And (X2 <> -1.7E+308) And (Y2 <> Ymean) And (Y1 <> Ymean) Then
                Y2 = Log(Z)
                Y1 = Log(R)
                Beta(3) = (Y1 - Y2) / (X2 - X1)
                Beta(2) = Exp(Y2 + Beta(3) * X2)
            Else
                Beta(2) = 1
                Beta(3) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 17
            FG.Model = StringTable2.GetText(830871)
            FG.Mdl = StringTable2.GetText(830918)
            FT.FPT.PlotModel = StringTable2.GetText(830977)
            FG.NumParms = 3
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' Beta(1) is set after the bounds lookup here; it is the top level that both Y values
            ' are compared with.
            Beta(1) = FT.FPT.YTranMax
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) And (X2 <> -1.7E+308) And (X1 <> -1.7E+308) Then
                ' The double log needs 0 < Y < Beta(1); no branch tests this before the logs. The
                ' transformed values are then fitted as a line in X, with Beta(2) the slope and
                ' Beta(3) the zero crossing, as in Case 14.
                Z = -Log(Log(Beta(1)) - Log(Y2))
                R = -Log(Log(Beta(1)) - Log(Y1))
                If (X2 <> X1) Then
                    Beta(2) = (Z - R) / (X2 - X1)
                    If (Beta(2) <> 0) Then
                        Beta(3) = X2 - (Z / Beta(2))
                    Else
                        Beta(3) = 0
                    End If
                Else
                    Beta(2) = 1
                    Beta(3) = 0
                End If
            Else
                Beta(2) = 1
                Beta(3) = 0
            End If
            SetParameterVector(FG, Beta)
        Case 18
            FG.Model = StringTable2.GetText(830994)
            FG.Mdl = StringTable2.GetText(831041)
            FT.FPT.PlotModel = StringTable2.GetText(423773)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            Beta(1) = FT.FPT.YTranMax
            ' A zero top is replaced by 1 so the differences below have a nonzero level.
            If (Beta(1) = 0) Then
                Beta(1) = 1
            End If
            Beta(4) = 1
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' Absolute X values are taken only for unmarked points, so the marker test below still
            ' recognises missing points.
            If (X1 <> -1.7E+308) Then
                X1 = Abs(X1)
            End If
            If (X2 <> -1.7E+308) Then
                X2 = Abs(X2)
            End If
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) And (X2 <> -1.7E+308) And (X1 <> -1.7E+308) Then
                ' Z and R are ln(Beta(1) - Y). A Y at or above the top gets -99 in place of the
                ' log.
                Z = Beta(1) - Y2
                R = Beta(1) - Y1
                If (Z > 0) Then
                    Z = Log(Z)
                Else
                    Z = -99
                End If
                If (R > 0) Then
                    R = Log(R)
                Else
                    R = -99
                End If
                If (X2 <> X1) Then
                    ' Beta(3) is the negative slope of ln(Beta(1) - Y) against X, and the next
                    ' line gives that line's value at X = 0. Beta(1) = 10 with (0, 5) and (1,
                    ' 8.16) gives R = 1.609 and Z = 0.609. Then Beta(3) = 1 and the value at zero
                    ' is 1.609.
                    Beta(3) = (Z - R) / (X1 - X2)
                    Beta(2) = Beta(3) * X2 + Z
                    ' The exponent is capped: below 80 the start becomes Beta(1) minus the
                    ' exponential (10 - 5 = 5 in the example); otherwise Beta(1) - 99999 is used.
                    If (Beta(2) < 80) Then
                        Beta(2) = Beta(1) - Exp(Beta(2))
                    Else
                        Beta(2) = Beta(1) - 99999
                    End If
                Else
                    Beta(3) = 1
                    Beta(2) = 0
                End If
            Else
                Beta(3) = 1
                Beta(2) = 0
            End If
            SetParameterVector(FG, Beta)
        Case 19
            FG.Model = StringTable2.GetText(831118)
            FG.Mdl = StringTable2.GetText(831161)
            FT.FPT.PlotModel = StringTable2.GetText(831234)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' Absolute values of the top and of the picked points are used throughout, with a zero
            ' top replaced by 1.
            Beta(1) = Abs(FT.FPT.YTranMax)
            Beta(2) = 0
            If (Beta(1) = 0) Then
                Beta(1) = 1
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            If (X2 <> -1.7E+308) Then
                X2 = Abs(X2)
            End If
            If (X1 <> -1.7E+308) Then
                X1 = Abs(X1)
            End If
            If (Y2 <> -1.7E+308) Then
                Y2 = Abs(Y2)
            End If
            If (Y1 <> -1.7E+308) Then
                Y1 = Abs(Y1)
            End If
            ' X must be positive for the logs of X below.
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) And (X2 > 0) And (X1 > 0) Then
                Z = Beta(1) - Y2
                R = Beta(1) - Y1
                If (Z <> 0 And R <> 0) Then
                    ' Z and R become Y / (top - Y), since Beta(2) is 0. ln of that ratio is fitted
                    ' as a line in ln X. Top 10 with (1, 5) and (2, 8) gives ratios 1 and 4,
                    ' Beta(4) = 1.386 / 0.693 = 2 and Beta(3) = Exp(0.693 - 0.693) = 1.
                    Z = (Y2 - Beta(2)) / Z
                    R = (Y1 - Beta(2)) / R
                    Beta(4) = Log(X2) - Log(X1)
                    If (Beta(4) <> 0) And (Z > 0) And (R > 0) Then
                        Z = Log(Z)
                        R = Log(R)
                        Beta(4) = (Z - R) / Beta(4)
                        If (Beta(4) <> 0) Then
                            Beta(3) = Exp(Z / Beta(4) - Log(X2))
                        Else
                            Beta(4) = 1
                            Beta(3) = 1
                        End If
                    Else
                        Beta(4) = 1
                        Beta(3) = 1
                    End If
                Else
                    Beta(3) = 1
                    Beta(4) = 1
                End If
            Else
                Beta(3) = 1
                Beta(4) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 20
            FG.Model = StringTable2.GetText(831277)
            FG.Mdl = StringTable2.GetText(831352)
            FT.FPT.PlotModel = StringTable2.GetText(831447)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            Beta(1) = FT.FPT.YTranMax
            If (Beta(1) = 0) Then
                Beta(1) = 1
            End If
            Beta(2) = 0
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            If (Y2 <> -1.7E+308) And (Y1 <> -1.7E+308) And (X2 <> -1.7E+308) And (X1 <> -1.7E+308) Then
                ' Same transform as Case 14 with the indices moved by one: Beta(3) is the slope
                ' and Beta(4) the zero crossing of -ln(1 - Y/Beta(1)).
                Z = Y2 / Beta(1)
                R = Y1 / Beta(1)
                If (Z < 1) And (R < 1) Then
                    Z = -Log(1 - Z)
                    R = -Log(1 - R)
                    If (X2 <> X1) Then
                        Beta(3) = (Z - R) / (X2 - X1)
                        If (Beta(3) <> 0) Then
                            Beta(4) = X2 - Z / Beta(3)
                        Else
                            Beta(3) = 1
                            Beta(4) = 0
                        End If
                    Else
                        Beta(3) = 1
                        Beta(4) = 0
                    End If
                Else
                    Beta(3) = 1
                    Beta(4) = 0
                End If
            Else
                Beta(3) = 1
                Beta(4) = 0
            End If
            SetParameterVector(FG, Beta)
        Case 21
            FG.Model = StringTable2.GetText(831464)
            FG.Mdl = StringTable2.GetText(831487)
            FT.FPT.PlotModel = StringTable2.GetText(670985)
            FG.NumParms = 2
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' Beta(1) is 95 percent of the absolute X minimum. Beta(2) divides the first Y by
            ' ln|X1 - Beta(1)|, and it keeps the log value 0 when that log is 0.
            Beta(1) = Abs(FT.FPT.XTranMin) * 0.95
            Beta(2) = Log(Abs(X1 - Beta(1)))
            If (Beta(2) <> 0) Then
                Beta(2) = Y1 / Beta(2)
            End If
            SetParameterVector(FG, Beta)
        Case 22
            FG.Model = StringTable2.GetText(831524)
            FG.Mdl = StringTable2.GetText(831543)
            FT.FPT.PlotModel = StringTable2.GetText(711112)
            FG.NumParms = 2
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            Beta(1) = 0
            Beta(2) = 0
            ' The text start fields of FT.FPT are read. Beta(1) parsed here is replaced below, and
            ' a zero Beta(2) becomes 0.1.
            If (Len(FT.FPT.SV(1)) > 0) Then
                Beta(1) = MathHelper.ParseIntegerPart(FT.FPT.SV(1))
            End If
            If (Len(FT.FPT.SV(2)) > 0) Then
                Beta(2) = MathHelper.ParseIntegerPart(FT.FPT.SV(2))
            End If
            If (Beta(2) = 0) Then
                Beta(2) = 0.1
            End If
            ' Beta(1) = Y1 / (1 - Beta(2) ^ X2), combining the first point's Y with the middle
            ' point's X. A zero divisor gives 1 instead.
            Beta(1) = 1 - Beta(2) ^ X2
            If (Beta(1) <> 0) Then
                Beta(1) = Y1 / Beta(1)
            Else
                Beta(1) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 23
            FG.Model = StringTable2.GetText(831574)
            FG.Mdl = StringTable2.GetText(831605)
            FT.FPT.PlotModel = StringTable2.GetText(831644)
            FG.NumParms = 3
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            Beta(3) = 1
            ' ln|Y| is fitted as a line in |X| * ln|X| through the middle and first points.
            ' Beta(2) is the slope and Beta(1) the exponential of the intercept.
            X2 = Abs(X2) * Log(Abs(X2))
            X1 = Abs(X1) * Log(Abs(X1))
            Y2 = Log(Abs(Y2))
            Y1 = Log(Abs(Y1))
            Beta(2) = (Y2 - Y1) / (X2 - X1)
            Beta(1) = Exp(Y2 - Beta(2) * X2)
            SetParameterVector(FG, Beta)
        Case 24
            FG.Model = StringTable2.GetText(831667)
            FG.Mdl = StringTable2.GetText(831722)
            FT.FPT.PlotModel = StringTable2.GetText(831793)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            Beta(3) = 0
            Beta(4) = 0
            ' ln Y is fitted against X, with Y ≈ Beta(1) * Exp(-Beta(2) * X). Points (0, e^2) and
            ' (1, e) give Beta(2) = 1 and Beta(1) = Exp(1 + 1) = e^2.
            If (Y2 > 0 And Y1 > 0) Then
                Y2 = Log(Y2)
                Y1 = Log(Y1)
                Beta(2) = -(Y2 - Y1) / (X2 - X1)
                Beta(1) = Exp(Y2 + Beta(2) * X2)
            Else
                Beta(1) = 1
                Beta(2) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 25
            FG.Model = StringTable2.GetText(831836)
            FG.Mdl = StringTable2.GetText(831875)
            FT.FPT.PlotModel = StringTable2.GetText(831930)
            FG.NumParms = 3
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' All three picked points need positive X and Y for the logs.
            If (Y2 > 0) And (Y1 > 0) And (Y3 > 0) And (X2 > 0) And (X1 > 0) And (X3 > 0) Then
                ' Solves ln Y = a + b ln X + c X exactly through the first, middle and last
                ' points. Differences from the middle point remove a. Dividing each difference
                ' equation by its ln X difference and subtracting leaves c alone. Beta(2) holds
                ' the divisor first, then Beta(3) becomes c, Beta(2) becomes b and Beta(1) becomes
                ' a.
                Y2 = Log(Y2)
                Y1 = Log(Y1)
                Y3 = Log(Y3)
                YtMid = Log(X2)
                Dim Y12, Y13 As Double
                Dim YtY1 As Double = Log(X1)
                Dim YtY2 As Double = Log(X3)
                X12 = Y2 - Y1
                X13 = Y2 - Y3
                Y12 = YtMid - YtY1
                Y13 = YtMid - YtY2
                XMin = X2 - X1
                YtMin = X2 - X3
                If (Y12 <> 0) And (Y13 <> 0) Then
                    Beta(2) = (XMin / Y12) - (YtMin / Y13)
                    Beta(3) = (X12 / Y12) - (X13 / Y13)
                    If (Beta(2) <> 0) Then
                        Beta(3) = Beta(3) / Beta(2)
                        Beta(2) = (X12 / Y12) - Beta(3) * XMin / Y12
                        Beta(1) = Y2 - Beta(2) * YtMid - Beta(3) * X2
                        ' The exponential of a is taken only below 400; otherwise 1000 is used.
                        ' Beta(3) is then negated, so the start reads Y = Beta(1) * X ^ Beta(2) *
                        ' Exp(-Beta(3) * X).
                        If (Beta(1) < 400) Then
                            Beta(1) = Exp(Beta(1))
                        Else
                            Beta(1) = 1000
                        End If
                        Beta(3) = -Beta(3)
                    Else
                        ' The fallback uses the middle of the Y range and zero for the other two
                        ' parameters.
                        Beta(1) = (FT.FPT.YTranMax + FT.FPT.YTranMin) / 2
                        Beta(2) = 0
                        Beta(3) = 0
                    End If
                Else
                    Beta(1) = (FT.FPT.YTranMax + FT.FPT.YTranMin) / 2
                    Beta(2) = 0
                    Beta(3) = 0
                End If
            Else
                Beta(1) = (FT.FPT.YTranMax + FT.FPT.YTranMin) / 2
                Beta(2) = 0
                Beta(3) = 0
            End If
            SetParameterVector(FG, Beta)
        Case 26
            FG.Model = StringTable2.GetText(831967)
            FG.Mdl = StringTable2.GetText(832014)
            FT.FPT.PlotModel = StringTable2.GetText(832077)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            Beta(1) = 1
            Beta(2) = 1
            Beta(3) = 1
            Beta(4) = 1
            SetParameterVector(FG, Beta)
        Case 27
            FG.Model = StringTable2.GetText(832114)
            FG.Mdl = StringTable2.GetText(832157)
            FT.FPT.PlotModel = StringTable2.GetText(337202)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' The floor is pushed outward so it sits below YTranMin: 20 becomes 19 and -20 becomes
            ' -22.
            Beta(1) = FT.FPT.YTranMin
            If (Beta(1) < 0) Then
                Beta(1) = Beta(1) * 1.1
            Else
                Beta(1) = Beta(1) * 0.95
            End If
            ' Beta(4) is the centre of the X range. ln|Y - floor| is then fitted as a line in (X -
            ' Beta(4))^2.
            Beta(4) = (FT.FPT.XTranMax + FT.FPT.XTranMin) / 2
            Y2 = Log(Abs(Y2 - Beta(1)))
            Y1 = Log(Abs(Y1 - Beta(1)))
            X2 = (X2 - Beta(4)) ^ 2
            X1 = (X1 - Beta(4)) ^ 2
            If (X2 <> X1) Then
                ' Beta(3) is the negative slope and Beta(2) the line's value at squared distance
                ' 0, so ln(Y - Beta(1)) = Beta(2) - Beta(3) * (X - Beta(4))^2 at both points.
                Beta(3) = (Y2 - Y1) / (X1 - X2)
            Else
                Beta(3) = 1
            End If
            Beta(2) = Y1 + Beta(3) * X1
            SetParameterVector(FG, Beta)
        Case 28
            FG.Model = StringTable2.GetText(832216)
            FG.Mdl = StringTable2.GetText(832273)
            FT.FPT.PlotModel = StringTable2.GetText(582830)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            Beta(1) = 1
            Beta(2) = 1
            Beta(3) = 1
            Beta(4) = 1
            SetParameterVector(FG, Beta)
        Case 29
            FG.Model = StringTable2.GetText(832346)
            FG.Mdl = StringTable2.GetText(832369)
            FT.FPT.PlotModel = StringTable2.GetText(533355)
            FG.NumParms = 2
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' Same ln-line fit as Case 24. Beta(1) is exponentiated only below 50 and otherwise
            ' stays on the log scale. Non-positive Y gives the first point's Y and a zero rate.
            If (Y2 > 0 And Y1 > 0) Then
                Y2 = Log(Y2)
                Y1 = Log(Y1)
                Beta(2) = -(Y2 - Y1) / (X2 - X1)
                Beta(1) = Y2 + Beta(2) * X2
                If (Beta(1) < 50) Then
                    Beta(1) = Exp(Beta(1))
                End If
            Else
                Beta(1) = Y1
                Beta(2) = 0
            End If
            SetParameterVector(FG, Beta)
        Case 30
            FG.Model = StringTable2.GetText(832404)
            FG.Mdl = StringTable2.GetText(832443)
            FT.FPT.PlotModel = StringTable2.GetText(832514)
            FG.NumParms = 4
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' Pairs repeat a level and a third of it: YTranMax = 12 gives 6, 2, 6, 2.
            Beta(1) = FT.FPT.YTranMax / 2
            Beta(2) = Beta(1) / 3
            Beta(3) = Beta(1)
            Beta(4) = Beta(2)
            SetParameterVector(FG, Beta)
        Case 31
            FG.Model = StringTable2.GetText(832553)
            FG.Mdl = StringTable2.GetText(832612)
            FT.FPT.PlotModel = StringTable2.GetText(832719)
            FG.NumParms = 6
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' Three pairs from a third of the top: YTranMax = 9 gives 3, 1, 3, 1, 3, 1.
            Beta(1) = FT.FPT.YTranMax / 3
            Beta(2) = Beta(1) / 3
            Beta(3) = Beta(1)
            Beta(4) = Beta(2)
            Beta(5) = Beta(1)
            Beta(6) = Beta(2)
            SetParameterVector(FG, Beta)
        Case 32
            FG.Model = StringTable2.GetText(832758)
            FG.Mdl = StringTable2.GetText(832799)
            FT.FPT.PlotModel = StringTable2.GetText(832878)
            FG.NumParms = 4
            ' Only the mid-range target X is used from this call; it becomes the start for
            ' Beta(4).
            FindNearestObservations(MinX, MinY, MinYt, YMidPt, YLowPt, YHighPt, Yin, XMidPt, XLowPt, XHighPt, Xin, SPAN, FT, FG)
            Beta(3) = 1
            Beta(4) = XMidPt
            If (FT.FPT.XTranMax - FT.FPT.XTranMin) <> 0 Then
                Beta(2) = ((FT.FPT.YTranMax - FT.FPT.YTranMin) / (FT.FPT.XTranMax - FT.FPT.XTranMin))
            Else
                Beta(2) = 0
            End If
            ' Anchoring at the lower corner gives the same line as the upper-corner anchoring in
            ' Case 1, since the slope comes from both corners. The bounds are loaded after the
            ' starts, which is harmless because Beta is local until SetParameterVector.
            Beta(1) = FT.FPT.YTranMin - Beta(2) * FT.FPT.XTranMin
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            SetParameterVector(FG, Beta)
        Case 33
            FG.Model = StringTable2.GetText(832909)
            FG.Mdl = StringTable2.GetText(832978)
            FT.FPT.PlotModel = StringTable2.GetText(833114)
            FG.NumParms = 5
            FindNearestObservations(MinX, MinY, MinYt, YMidPt, YLowPt, YHighPt, Yin, XMidPt, XLowPt, XHighPt, Xin, SPAN, FT, FG)
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            If (FT.FPT.XTranMax - FT.FPT.XTranMin) <> 0 Then
                Beta(2) = (FT.FPT.YTranMax - FT.FPT.YTranMin) / (FT.FPT.XTranMax - FT.FPT.XTranMin)
            Else
                Beta(2) = 0
            End If
            Beta(1) = FT.FPT.YTranMax - Beta(2) * FT.FPT.XTranMax
            Beta(3) = 0
            Beta(4) = XMidPt
            Beta(5) = 0
            SetParameterVector(FG, Beta)
        Case 34
            FG.Model = StringTable2.GetText(833151)
            FG.Mdl = StringTable2.GetText(833220)
            FT.FPT.PlotModel = StringTable2.GetText(833356)
            FG.NumParms = 5
            FindNearestObservations(MinX, MinY, MinYt, YMidPt, YLowPt, YHighPt, Yin, XMidPt, XLowPt, XHighPt, Xin, SPAN, FT, FG)
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            If (FT.FPT.XTranMax - FT.FPT.XTranMin) <> 0 Then
                Beta(2) = (FT.FPT.YTranMax - FT.FPT.YTranMin) / (FT.FPT.XTranMax - FT.FPT.XTranMin)
            Else
                Beta(2) = 0
            End If
            Beta(1) = FT.FPT.YTranMax - Beta(2) * FT.FPT.XTranMax
            Beta(3) = 0
            Beta(4) = XMidPt
            Beta(5) = 0
            SetParameterVector(FG, Beta)
        Case 35
            FG.Model = StringTable2.GetText(833393)
            FG.Mdl = StringTable2.GetText(833462)
            FT.FPT.PlotModel = StringTable2.GetText(833598)
            FG.NumParms = 6
            FindNearestObservations(MinX, MinY, MinYt, YMidPt, YLowPt, YHighPt, Yin, XMidPt, XLowPt, XHighPt, Xin, SPAN, FT, FG)
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            If (FT.FPT.XTranMax - FT.FPT.XTranMin) <> 0 Then
                Beta(2) = (FT.FPT.YTranMax - FT.FPT.YTranMin) / (FT.FPT.XTranMax - FT.FPT.XTranMin)
            Else
                Beta(2) = 0
            End If
            Beta(1) = FT.FPT.YTranMax - Beta(2) * FT.FPT.XTranMax
            ' Beta(6) is not assigned in this case and keeps its Dim value of 0.
            Beta(3) = 0
            Beta(4) = XMidPt
            Beta(5) = 0
            SetParameterVector(FG, Beta)
        Case 36
            FG.Model = StringTable2.GetText(833641)
            FG.Mdl = StringTable2.GetText(833714)
            FT.FPT.PlotModel = StringTable2.GetText(833850)
            FG.NumParms = 6
            FindNearestObservations(MinX, MinY, MinYt, YMidPt, YLowPt, YHighPt, Yin, XMidPt, XLowPt, XHighPt, Xin, SPAN, FT, FG)
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' The slope runs from the one-third target X and the Y of the observation nearest it
            ' (or YTranMin) to the top corner. Beta(4) and Beta(6) take the one-third and
            ' two-thirds targets. X from 0 to 9 gives 3 and about 6.
            If (FT.FPT.XTranMax - XLowPt) <> 0 Then
                Beta(2) = (FT.FPT.YTranMax - YLowPt) / (FT.FPT.XTranMax - XLowPt)
            Else
                Beta(2) = 0
            End If
            Beta(1) = FT.FPT.YTranMax - Beta(2) * FT.FPT.XTranMax
            Beta(3) = 0
            Beta(4) = XLowPt
            Beta(5) = 0
            Beta(6) = XHighPt
            SetParameterVector(FG, Beta)
        Case 37
            FG.Model = StringTable2.GetText(833899)
            FG.Mdl = StringTable2.GetText(833942)
            FT.FPT.PlotModel = StringTable2.GetText(830977)
            FG.NumParms = 2
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            Beta(1) = 1
            ' A reciprocal of the top is used only when the top is positive; otherwise 1.
            If (FT.FPT.YTranMax > 0) Then
                Beta(2) = 1 / FT.FPT.YTranMax
            Else
                Beta(2) = 1
            End If
            SetParameterVector(FG, Beta)
        Case 38
            FG.Model = StringTable2.GetText(834005)
            FG.Mdl = StringTable2.GetText(834036)
            FT.FPT.PlotModel = StringTable2.GetText(834095)
            FG.NumParms = 3
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            ' Example: YTranMax = 9 gives 9, 3 and 1.
            Beta(1) = FT.FPT.YTranMax
            Beta(2) = Beta(1) / 3
            Beta(3) = 1
            SetParameterVector(FG, Beta)
        Case 39
            FG.Model = StringTable2.GetText(834104)
            FG.Mdl = StringTable2.GetText(834187)
            FT.FPT.PlotModel = StringTable2.GetText(834294)
            FG.NumParms = 6
            MapParameterBounds(Ndx, FT, FG, V)
            If (V = 1) Then
                Exit Sub
            End If
            FindReferencePoints(Y2, X2, Y1, X1, Y3, X3, NoObs, FG)
            ' Both spans are floored at 1 so the divisions stay bounded. X from 0 to 100 and Y
            ' from 0 to 10 give 0.5, 0.0001, 0.2, 0.02, 0.3 and 0.03 for Beta(1) to Beta(6).
            SPAN = Abs(FT.FPT.XTranMax - FT.FPT.XTranMin)
            If (SPAN <= 1) Then
                SPAN = 1
            End If
            SPAN2 = Abs(FT.FPT.YTranMin - FT.FPT.YTranMax)
            If (SPAN2 <= 1) Then
                SPAN2 = 1
            End If
            Beta(1) = 5 / SPAN2
            Beta(3) = 2 / SPAN2
            Beta(5) = 3 / SPAN2
            Beta(2) = 0.01 / SPAN
            Beta(4) = 2 / SPAN
            Beta(6) = 3 / SPAN
            SetParameterVector(FG, Beta)
            ' Reloads the bounds for this model after SetParameterVector has already used the
            ' start settings. Each name is known to match, because MapParameterBounds would have
            ' returned early otherwise, so Ndx stops on a real entry.
            For I = 1 To FG.NumParms
                For Ndx = 1 To 10
                    If FG.BName(I) = FT.Bound(Ndx).Parm Then
                        Exit For
                    End If
                Next Ndx
                With FT.Bound(Ndx)
                    ' A bound pair symmetric about zero gets its lower limit replaced by 0 before
                    ' it is copied into FG.LBnd.
                    If (.Lower = -.Upper) Then
                        .Lower = 0
                    End If
                    FG.LBnd(I) = .Lower
                    FG.UBnd(I) = .Upper
                    FG.SVFlag(I) = .StartFlag
                    FG.SV(I) = .Start
                End With
            Next I
        End Select

        ' Runs for built-in models only. The model text gets the Y label and a table separator in
        ' front, and each occurrence of a table placeholder in it is replaced by the X label
        ' through FormatHelpers.ReplaceAllOccurrences.
        If (FT.FPT.ModelType > 0) Then
            FG.Model = FT.FPT.LabTranY & StringTable2.GetText(180058) & FormatHelpers.ReplaceAllOccurrences(0, FG.Model, StringTable2.GetText(175841), FT.FPT.LabTranX)
            FT.FPT.Model = FG.Model
            ' Ten entries are copied whatever NumParms is; any entry the chosen case never set is
            ' still 0 from the Dim.
            For I = 1 To 10
                FG.Beta(I) = Beta(I)
            Next I
        End If

    End Sub

End Module
End Namespace

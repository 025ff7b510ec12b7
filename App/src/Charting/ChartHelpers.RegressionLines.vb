' Computes axis tick scales, resets legend groups to fixed style presets, and derives trend-line
' parameters and confidence-ellipse outlines from accumulated sums. DoMeta fills in a usable Base
' and TargetTicks before handing the same structure to ComputeAxisScale, which relies on both
' being set. The regression routines each take a RegressionData ByRef, read its sums or centroid
' fields, and write slope, intercept, R2 or the centroid flag back into it. ComputeTrendLine can
' also consume a fit held in Tolerances.CachedRegressionState, clearing its flag as it does. Tick
' and ellipse arrays are filled from index 1, leaving slot 0 unused.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Charting
Partial Module ChartHelpers

    ''' <summary>
    ''' Turns InMin..InMax into tick positions X(1..NumTicks), an output window OutMin..OutMax, a
    ''' tick Interval and a decimal count. If the interval comes out as 10 for data 3..47, OutMin is
    ''' 0, OutMax is 50, six ticks result and Decimals is 0.
    ''' </summary>
    Public Sub ComputeAxisScale(ByRef scale As ChartStructures.MetaRefNumbersType)
        Dim span As Double

        ' S is cleared on every call, whichever branch runs.
        scale.S = ""

        span = scale.InMax - scale.InMin
        ' A zero or inverted span gets a fixed window one unit wide, centred on InMin. For InMin =
        ' InMax = 5 the ticks are 4.5, 5 and 5.5.
        If span <= 0.0# Then
            scale.Range = 1.0#
            scale.Interval = 1.0#
            scale.Decimals = 1
            scale.OutMin = scale.InMin - 0.5
            scale.OutMax = scale.InMin + 0.5
            scale.RangeRatio = 1.0#

            scale.NumTicks = 3
            ' ReDim X(3) allocates slots 0..3; only 1..3 are filled.
            ReDim scale.X(scale.NumTicks)
            scale.X(1) = scale.OutMin
            scale.X(2) = scale.InMin
            scale.X(3) = scale.OutMax
        Else


            'Table IIa - Range Between Tick Values
            scale.Range = ChartAxisHelpers.NiceNumber((scale.InMax - scale.InMin), scale.Base, 1)

            ' Aims for TargetTicks - 1 gaps across Range. A TargetTicks of 1 would divide by zero
            ' here, which DoMeta prevents.
            scale.Interval = ChartAxisHelpers.NiceNumber((scale.Range / (scale.TargetTicks - 1)), scale.Base, 0)


            'Table Ia - Decimal Places
            scale.Decimals = CInt(-(Math.Floor(ChartAxisHelpers.LogBase(scale.Interval, scale.Base))))
            ' Negative counts, produced by intervals of Base or more, are clamped so whole-number
            ' intervals show no decimals.
            If scale.Decimals < 0 Then scale.Decimals = 0

            'Table IIb - Tick Values
            scale.OutMin = Math.Floor((scale.InMin / scale.Interval)) * scale.Interval

            ' Both ends snap outward to multiples of Interval so the window always contains the
            ' data.
            scale.OutMax = Math.Ceiling(scale.InMax / scale.Interval) * scale.Interval


            Dim maxTicks As Integer
            Dim tick As Double
            Dim tick2 As Double
            Dim tick3 As Double

            ' The spare 1000 slots absorb the extra ticks that outward snapping can add beyond
            ' Range / Interval.
            maxTicks = CInt((scale.Range / scale.Interval) + 1000)

            ReDim scale.X(maxTicks)

            scale.NumTicks = 0
            ' The half-interval slack on the upper bound keeps rounding in the repeated Double
            ' additions from dropping the final tick.
            For tick = scale.OutMin To scale.OutMax + 0.5 * scale.Interval Step scale.Interval
                scale.NumTicks = scale.NumTicks + 1
                scale.X(scale.NumTicks) = tick
            Next tick
            ' OutMax is taken from the last tick actually generated, not from the snapped value.
            scale.OutMax = scale.X(scale.NumTicks)


            ' Tick counts of 7, 9 or 11 have 6, 8 or 10 gaps, so doubling the interval still lands
            ' on OutMax; 13 ticks have 12 gaps, so tripling does too. For example, 0..60 in steps
            ' of 10 gives 7 ticks, which becomes 0, 20, 40, 60. The re-run overwrites X from slot
            ' 1, so stale entries beyond the new count remain until the trim below.
            Select Case scale.NumTicks
                Case 7, 9, 11
                    scale.NumTicks = 0
                    scale.Interval = scale.Interval * 2
                    For tick2 = scale.OutMin To scale.OutMax + 0.5 * scale.Interval Step scale.Interval

                        scale.NumTicks = scale.NumTicks + 1
                        scale.X(scale.NumTicks) = tick2
                    Next tick2
                    scale.OutMax = scale.X(scale.NumTicks)
                Case 13
                    scale.NumTicks = 0
                    scale.Interval = scale.Interval * 3
                    For tick3 = scale.OutMin To scale.OutMax + 0.5 * scale.Interval Step scale.Interval

                        scale.NumTicks = scale.NumTicks + 1
                        scale.X(scale.NumTicks) = tick3
                    Next tick3
                    scale.OutMax = scale.X(scale.NumTicks)
            End Select

            ' Trimming removes the spare capacity and any stale ticks left by a coarser re-run.
            ReDim Preserve scale.X(scale.NumTicks)


            ' This is the share of the axis, in whole percent, that the data covers. Data 3..47 on
            ' a 0..50 axis gives Int(88) = 88.
            scale.RangeRatio = Int(100.0# * (scale.InMax - scale.InMin) / (scale.OutMax - scale.OutMin))
        End If

    End Sub


    ''' <summary>
    ''' The automatic ticks of an axis from its data range (InMin to InMax): base-10 nice numbers aiming at six
    ''' ticks unless TargetTicks is set, through ComputeAxisScale. Data 3..47 gives ticks 0, 10, ..., 50.
    ''' </summary>
    Public Sub DoMeta(ByRef meta As ChartStructures.MetaRefNumbersType)
        ' A Base above 1 is kept as given. Only unset or invalid values fall back to 10.
        If meta.Base <= 1 Then meta.Base = 10
        ' A TargetTicks below 2 would make the divisor TargetTicks - 1 zero or negative in
        ' ComputeAxisScale.
        If meta.TargetTicks < 2 Then meta.TargetTicks = 6
        ComputeAxisScale(meta)
    End Sub

    ''' <summary>
    ''' Overwrites a legend group with one of four presets; any other style leaves the group
    ''' untouched. Each preset writes a different set of fields, and fields a preset skips keep
    ''' their earlier values. Style 3 leaves CustomLabel and SymbolSize alone, style 4 leaves Length
    ''' and Width alone, and only style 2 sets ShowSymbols, ShowByGroups, LabelOrder and
    ''' CombiningText. Style 1 is the only preset with Show = 1.
    ''' </summary>
    Public Sub ApplyLegendGroupStyle(ByVal style As Integer, ByVal index As Integer, ByRef group As ChartStructures.LegendGroupType)
        Select Case style

            Case 1
                group.TxT.SetLabelText(1, "AX" & index.ToString)
                group.Title.SetTitleText(1, "")

                group.TxT.Reset(0)
                group.Title.Reset(0)
                group.SymbolSize = 100
                group.CustomFont = 0
                group.CustomLabel = 0
                group.CustomLayout = 0
                group.CustomTitle = 0
                group.Length = 20
                group.Width = 1
                group.Show = 1
                group.NewColumn = 0
                group.ShowVertSpace = 0
                group.VerticalSpace = 10

            Case 2
                group.TxT.SetLabelText(1, "AX" & index.ToString)
                group.Title.SetTitleText(1, "")
                group.TxT.Reset(0)
                group.Title.Reset(0)
                group.CustomFont = 0
                group.CustomLabel = 0
                group.CustomLayout = 0
                group.CustomTitle = 0
                group.SymbolSize = 100
                group.Length = 20
                group.Show = 0
                group.Width = 1
                group.ShowSymbols = 0
                group.ShowByGroups = 0
                group.LabelOrder = 0
                group.CombiningText = "and"
                group.NewColumn = 0
                group.ShowVertSpace = 0
                group.VerticalSpace = 10

            Case 3
                group.TxT.SetLabelText(1, "BX" & index.ToString)
                group.Title.SetTitleText(1, "")
                group.TxT.Reset(0)
                group.Title.Reset(0)
                group.CustomFont = 0
                group.CustomLayout = 0
                group.CustomTitle = 0
                group.Length = 20
                group.Show = 0
                group.Width = 1
                group.NewColumn = 0
                group.ShowVertSpace = 0
                group.VerticalSpace = 10

            Case 4
                group.TxT.SetLabelText(1, "CX" & index.ToString)
                group.Title.SetTitleText(1, "")
                group.TxT.Reset(0)
                group.Title.Reset(0)
                group.CustomFont = 0
                group.CustomLabel = 0
                group.CustomLayout = 0
                group.CustomTitle = 0
                group.SymbolSize = 100
                group.Show = 0
                group.NewColumn = 0
                group.ShowVertSpace = 0
                group.VerticalSpace = 10

        End Select

    End Sub

    ''' <summary>
    ''' Same four presets as ApplyLegendGroupStyle, applied to a pie-label legend group. The
    ''' per-style differences in skipped fields follow the same pattern. Only style 1 looks at
    ''' labelType; styles 2 to 4 reset TxT with all zeros.
    ''' </summary>
    Public Sub ApplyPieLabelLegendStyle(ByVal style As Integer, ByVal index As Integer, ByRef group As ChartStructures.LegendPieLabelGroupType, ByVal labelType As BRAVATRO.Enums._CustomLabelType)
        Select Case style

            Case 1
                group.Title.SetText(1, "")

                ' Label, Value and any other label type each get their own label prefix and their
                ' own Reset arguments.
                Select Case labelType
                    Case BRAVATRO.Enums._CustomLabelType.Label
                        group.TxT.SetText(1, "AX" & index.ToString)
                        group.TxT.Reset(0, 10, 0, 0, 0, 0, 0, 0)
                    Case BRAVATRO.Enums._CustomLabelType.Value
                        group.TxT.SetText(1, "EX" & index.ToString)
                        group.TxT.Reset(0, -80, 1, 0, 0, 0, 0, 0)
                    Case Else
                        group.TxT.SetText(1, "FX" & index.ToString)
                        group.TxT.Reset(0, -120, 2, 0, 0, 0, 0, 0)
                End Select
                group.Title.Reset(0)
                group.SymbolSize = 100

                group.CustomFont = 0
                group.CustomLabel = 0
                group.CustomLayout = 0
                group.CustomTitle = 0
                group.Show = 1
                group.NewColumn = 0
                group.ShowVertSpace = 0
                group.VerticalSpace = 10

            Case 2
                group.TxT.SetText(1, "AX" & index.ToString)
                group.Title.SetText(1, "")
                group.TxT.Reset(0, 0, 0, 0, 0, 0, 0, 0)
                group.Title.Reset(0)
                group.CustomFont = 0
                group.CustomLabel = 0
                group.CustomLayout = 0
                group.CustomTitle = 0
                group.Length = 20
                group.Show = 0
                group.Width = 1
                group.ShowSymbols = 0
                group.ShowByGroups = 0
                group.LabelOrder = 0
                group.CombiningText = "and"
                group.NewColumn = 0
                group.ShowVertSpace = 0
                group.VerticalSpace = 10

            Case 3
                group.TxT.SetText(1, "BX" & index.ToString)
                group.Title.SetText(1, "")
                group.TxT.Reset(0, 0, 0, 0, 0, 0, 0, 0)
                group.Title.Reset(0)
                group.CustomFont = 0
                group.CustomLayout = 0
                group.CustomTitle = 0
                group.Length = 20
                group.Show = 0
                group.Width = 1
                group.NewColumn = 0
                group.ShowVertSpace = 0
                group.VerticalSpace = 10

            Case 4
                group.TxT.SetText(1, "CX" & index.ToString)
                group.Title.SetText(1, "")
                group.TxT.Reset(0, 0, 0, 0, 0, 0, 0, 0)
                group.Title.Reset(0)
                group.CustomFont = 0
                group.CustomLabel = 0
                group.CustomLayout = 0
                group.CustomTitle = 0
                group.SymbolSize = 100
                group.Show = 0
                group.NewColumn = 0
                group.ShowVertSpace = 0
                group.VerticalSpace = 10

        End Select
    End Sub


    ''' <summary>
    ''' Fits Y on X by least squares from the sums, then stores the inverted line, X in terms of Y,
    ''' with Slope = 1 / b and Intercept = -a / b. For the points (0,1), (1,3) and (2,5), sxy = 4
    ''' and sxx = 2, giving b = 2 and a = 1. The stored values are Slope 0.5 and Intercept -0.5.
    ''' </summary>
    Public Sub ComputeLineFit(ByRef data As ChartStructures.RegressionData)
        'Calculates the slope and intercept given that
        'the X, Y, XX, XY and N sums are available
        Dim intercept As Double, slope As Double
        Dim sxy As Double
        Dim sxx As Double

        intercept = 0.0#
        slope = 0.0#

        ' With fewer than two points it returns without writing, so data keeps its previous Slope
        ' and Intercept.
        If data.N1 < 2.0# Then Return

        sxy = data.SXY - (data.SX * data.SY / data.N1)
        sxx = data.SXX - (data.SX * data.SX / data.N1)

        ' When every X is equal, sxx is near zero, b stays 0, and both stored values become 0.
        If sxx > 1.0E-150 Then
            slope = sxy / sxx
        End If
        intercept = (data.SY / data.N1) - (slope * data.SX / data.N1)
        If slope <> 0.0# Then
            data.Intercept = -intercept / slope
            data.Slope = 1.0# / slope
        Else
            data.Intercept = 0.0#
            data.Slope = 0.0#
        End If

    End Sub
    ''' <summary>
    ''' Chooses the line from data.Who. Codes 23 and any unlisted code give intercept 0 and slope 1.
    ''' Code 22 uses raw sums. Code 0 uses mean-centred sums or a cached fit. Codes 1 and 2 use the
    ''' point geometry of bins.Ax(CurrentY). R2 is reset on every call and is only computed by codes
    ''' 22 and 0.
    ''' </summary>
    Public Sub ComputeTrendLine(ByRef data As ChartStructures.RegressionData, ByRef bins As ChartStructures.BinCounter)
        Dim current As Integer

        current = bins.CurrentY
        data.R2 = 0.0#
        If data.N1 < 2.0# Then
            data.Intercept = 0.0#
            data.Slope = 0.0#
            Return
        End If

        Select Case data.Who
            Case 23

                data.Intercept = 0.0#
                data.Slope = 1.0#
            Case 22
                data.Intercept = 0.0#
                data.Slope = 0.0#
                If data.SYY > 1.0E-150 Then
                    data.Slope = data.SXY / data.SYY

                    If data.SXX > 1.0E-150 Then
                        data.R2 = data.SXY / data.SYY * data.SXY / data.SXX
                    End If
                    data.Intercept = data.SX / data.N1 - data.Slope * data.SY / data.N2

                End If
            ' For the points (0,1), (1,3) and (2,5) with N2 = 3, syy = 8, sxy = 4 and sxx = 2.
            ' That gives Slope 0.5, R2 = 1 and Intercept -0.5, the same values ComputeLineFit
            ' stores.
            Case 0
                If data.N2 > 0.0# Then
                    Dim syy As Double
                    syy = data.SYY - (data.SY * data.SY / data.N2)
                    Dim sxy As Double
                    sxy = data.SXY - (data.SX * data.SY / data.N2)
                    Dim sxx As Double
                    sxx = data.SXX - (data.SX * data.SX / data.N2)

                    ' A pending cached fit is used once: its intercept and slope are copied and
                    ' the flag is cleared, leaving R2 at 0.
                    If Tolerances.CachedRegressionState.UseSavedFit = 0 Then
                        data.Intercept = 0.0#
                        data.Slope = 0.0#

                        If syy > 1.0E-150 Then
                            data.Slope = sxy / syy

                            If sxx > 1.0E-150 Then
                                data.R2 = sxy / syy * sxy / sxx
                            End If
                        End If
                        data.Intercept = data.SX / data.N2 - data.Slope * data.SY / data.N2
                    Else
                        data.Intercept = Tolerances.CachedRegressionState.Intercept
                        data.Slope = Tolerances.CachedRegressionState.Slope
                        Tolerances.CachedRegressionState.UseSavedFit = 0
                    End If

                Else
                    data.Intercept = 0.0#
                    data.Slope = 0.0#
                End If
            Case 1
                ' R2 gets a very large negative value here instead of a computed one.
                data.R2 = -1.7E+308
                ' The slope is the Y difference over the X difference of the point sums InPt +
                ' OutPt - XPt1 - XPt2. A zero X difference leaves Slope at 0.
                data.Slope = bins.Ax(current).InPt.X + bins.Ax(current).OutPt.X - bins.Ax(current).XPt1.X - bins.Ax(current).XPt2.X
                If data.Slope <> 0.0# Then
                    data.Slope = (bins.Ax(current).InPt.Y + bins.Ax(current).OutPt.Y - bins.Ax(current).XPt1.Y - bins.Ax(current).XPt2.Y) / data.Slope
                End If
                ' The line is anchored at the midpoint of XPt3 and XPt4; case 2 anchors it at the
                ' midpoint of InPt and OutPt instead.
                data.Intercept = (bins.Ax(current).XPt3.Y + bins.Ax(current).XPt4.Y) / 2.0# - data.Slope * (bins.Ax(current).XPt3.X + bins.Ax(current).XPt4.X) / 2.0#
            Case 2
                data.R2 = -1.7E+308
                data.Slope = bins.Ax(current).InPt.X + bins.Ax(current).OutPt.X - bins.Ax(current).XPt1.X - bins.Ax(current).XPt2.X
                If data.Slope <> 0.0# Then
                    data.Slope = (bins.Ax(current).InPt.Y + bins.Ax(current).OutPt.Y - bins.Ax(current).XPt1.Y - bins.Ax(current).XPt2.Y) / data.Slope
                End If
                data.Intercept = (bins.Ax(current).InPt.Y + bins.Ax(current).OutPt.Y) / 2.0# - data.Slope * (bins.Ax(current).InPt.X + bins.Ax(current).OutPt.X) / 2.0#

            Case Else
                data.Intercept = 0.0#
                data.Slope = 1.0#
        End Select
    End Sub


    ''' <summary>
    ''' Builds a closed confidence-ellipse outline around CentroidX, CentroidY. The semi-axes are
    ''' the square roots of the covariance matrix's eigenvalues times an F-distribution scale
    ''' factor. It needs pointCount &gt;= 2 and N1 &gt; 2, since N1 - 2 is a degrees-of-freedom and
    ''' a divisor; otherwise it returns leaving the arrays untouched.
    ''' </summary>
    Public Sub ComputeEllipsePoints(ByVal pointCount As Integer, ByVal confidence As Double, ByRef data As ChartStructures.RegressionData, ByRef xPoints() As Double, ByRef yPoints() As Double)
        If pointCount < 2 Or data.N1 <= 2 Then Return
        Dim cosRotation As Double
        Dim cosAngle As Double
        Dim angle As Double
        Dim angleStep As Double
        Dim determinant As Double
        Dim eigen1 As Double
        Dim eigen2 As Double
        Dim axis1 As Double
        Dim axis2 As Double
        Dim radians As Double
        Dim discriminant As Double
        Dim rotation As Double
        Dim sinRotation As Double
        Dim sinAngle As Double
        Dim varY As Double
        Dim covXY As Double
        Dim varX As Double
        Dim scaleFactor As Double
        Dim trace As Double
        Dim centerX As Double
        Dim centerY As Double
        Dim k As Integer

        Dim arg1 As Double = 1.0# - confidence
        Dim arg2 As Double = 2.0#
        Dim arg3 As Double = data.N1 - 2.0#
        scaleFactor = MathHelper2.InverseFDistribution(arg1, arg2, arg3) * 2.0# * (data.N1 - 1.0#) / (data.N1 - 2.0#)
        centerX = data.CentroidX
        centerY = data.CentroidY
        ' The variances and covariance come from the corrected sums divided by N1 - 1.
        varY = data.CorSum / (data.N1 - 1.0#)
        covXY = data.XYCorSum / (data.N1 - 1.0#)
        varX = data.XXCorSum / (data.N1 - 1.0#)

        determinant = varY * varX - covXY * covXY


        trace = varY + varX

        ' Eigenvalues of the 2x2 covariance matrix come from its trace and determinant. A
        ' discriminant pushed below zero by rounding is treated as 0, which gives equal axes. With
        ' both variances 1 and covariance 0, both eigenvalues are 1 and the outline is a circle of
        ' radius Sqrt(scaleFactor).
        discriminant = trace ^ 2 - 4.0# * determinant
        If discriminant >= 0.0# Then
            discriminant = Math.Sqrt(discriminant)
        Else
            discriminant = 0.0#
        End If

        eigen1 = (trace + discriminant) / 2.0#
        eigen2 = trace - eigen1


        ' This keeps axis1 as the longer semi-axis, the one the rotation angle below is measured
        ' for.
        If eigen1 < eigen2 Then MathHelper.Swap(eigen1, eigen2)

        axis1 = Math.Sqrt(eigen1 * scaleFactor)
        axis2 = Math.Sqrt(eigen2 * scaleFactor)


        ' The rotation angle is derived from the variance difference and twice the covariance.
        arg3 = varX - varY + Math.Sqrt((varX - varY) ^ 2 + 4.0# * covXY ^ 2)
        arg2 = 2.0# * covXY
        rotation = MathHelper.ArcTan2(arg3, arg2)
        cosRotation = Math.Cos(rotation)
        sinRotation = Math.Sin(rotation)


        ' The first and last points both sit at angle 0, so the outline closes. For pointCount 5
        ' the step is 90 and the angles are 0, 90, 180, 270, 0.
        angleStep = 360.0# / (pointCount - 1)

        ' ReDim discards any earlier contents and allocates 0..pointCount; only slots
        ' 1..pointCount are filled.
        ReDim xPoints(pointCount)
        ReDim yPoints(pointCount)

        angle = 0.0#
        For k = 1 To pointCount

            If k = 1 Or k = pointCount Then
                angle = 0.0#
            Else
                angle = angle + angleStep
            End If

            radians = angle * 3.14159265358979 / 180.0#

            cosAngle = Math.Cos(radians)
            sinAngle = Math.Sin(radians)

            ' Each point lies on the axis-aligned ellipse and is rotated by the angle, then
            ' shifted to the centroid.
            xPoints(k) = centerX + (axis1 * cosAngle * cosRotation - axis2 * sinAngle * sinRotation)
            yPoints(k) = centerY + (axis1 * cosAngle * sinRotation + axis2 * sinAngle * cosRotation)

        Next k


        ' The flag is set although this routine only reads the centroid.
        data.IsCentroidSet = True


    End Sub


    ''' <summary>
    ''' Gives Axis the slots 0 to upperIndex, each reset to the defaults AxisParmsType builds from
    ''' empty text.
    ''' </summary>
    Public Sub InitializeAxes(ByVal upperIndex As Integer, ByRef Axis() As ChartStructures.AxisParmsType)
        ' ReDim without Preserve discards any axes already held before they are reset.
        ReDim Axis(upperIndex)
        For i As Integer = 0 To upperIndex
            Axis(i).ParseFromString("")
        Next i
    End Sub

End Module
End Namespace

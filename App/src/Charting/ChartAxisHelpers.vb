' Computes reference values, minor ticks, decimal counts and label sizes for chart axes, and draws
' styled line segments and fill bars. For an axis, InitAxis parses the stored limits first;
' LayoutAxisLabels or LayoutAxisLabelsAtZero then dispatch on Ref.MajorType to a Compute*Refs
' routine, which fills the 1-based Ref.RefValue and Ref.RefLab arrays, calls ComputeDecimals and
' rebuilds the label format. The layout routines then measure the labels and fill Ref.MinorValue.
' The Compute*Refs routines compare limit fields with -1.7E+308 and, on a match, fall back to
' Minimum, Maximum or data-derived values. The line helpers normalise endpoints, let
' LineRenderer.DrawStyledLine prepare a pen, draw with it and dispose it.
Imports System.Math
Imports System.Drawing.Drawing2D

Namespace Charting
Partial Module ChartAxisHelpers

    ''' <summary>
    ''' Returns the number of decimals needed by the ticks in t(1..CountValue). Integral ticks, or a
    ''' first-to-last span over 100, give 0. Otherwise every tick is formatted with k digits, for k
    ''' from 10 down to 1, and the loop stops at the first k where some tick's text does not end in
    ''' table string 5584. That k is the result, and 11 remains if no k stops the loop. A result of
    ''' exactly 10 is replaced by an estimate from the mean tick step. MajorType is not read.
    ''' </summary>
    Public Function ComputeDecimals(ByVal MajorType As Integer, ByVal CountValue As Integer, ByVal t() As Double) As Integer

        Dim i As Integer
        Dim k As Integer
        Dim FormatStr As String
        Dim Temp As String
        Dim AllOneDigit As Boolean
        Dim AllMatch As Integer
        Dim TextLength As Integer
        Dim Decimals As Integer

        ' AllOneDigit starts True and is cleared only by a non-integral tick; the span test below
        ' can set it back to True.
        AllOneDigit = True

        If CountValue = 0 Then
            Decimals = 0
        Else

            For i = 1 To CountValue
                ' CInt rounds to the nearest integer, so 2.5 is compared with 2 and counts as
                ' non-integral, while 3.0 passes. Magnitudes beyond the Integer range make CInt
                ' throw an OverflowException.
                If Abs(t(i)) <> CInt(Abs(t(i))) Then
                    AllOneDigit = False
                    Exit For
                End If
            Next

            ' t(1) and t(CountValue) are taken as the two ends. For ticks from 0.5 to 150.5 the
            ' span is 150, so 0 decimals are used even though the ticks are fractional.
            If Abs(t(CountValue) - t(1)) > 100 Then
                AllOneDigit = True
            End If

            ' When Decimals is 0 here, no formatting test runs. Labels for such axes show whole
            ' numbers only.
            If AllOneDigit Then
                Decimals = 0
            Else
                ' 11 survives only when every k from 10 down to 1 left all ticks ending in the
                ' table string.
                Decimals = 11

                For k = 10 To 1 Step -1
                    ' The format is built with the same width 20 and flag True that the label code
                    ' passes later with Axis.Ref.Decimals. The test therefore matches how the
                    ' labels will be formatted.
                    FormatStr = PlotCalculations.BuildNumberFormatFromDigits(k, 20, True)
                    AllMatch = 1

                    For i = 1 To CountValue
                        Temp = Format(t(i), FormatStr)
                        TextLength = Temp.Length
                        ' The first tick whose text does not end in table string 5584 fixes
                        ' Decimals at this k. This Exit For and the AllMatch test below then leave
                        ' both loops.
                        If Right(Temp, 1) <> StringTable2.GetText(5584) Then
                            AllMatch = 0
                            Decimals = k
                            Exit For
                        End If
                    Next

                    If AllMatch = 0 Then
                        Exit For
                    End If
                Next

                ' Decimals equal to 10 means a tick already failed the test at the widest format.
                ' In that case the count comes from the average tick spacing instead.
                If Decimals = 10 Then

                    Dim Distance As Double
                    Dim IDist As Integer
                    Dim Sum As Double

                    Sum = 0
                    For IDist = 2 To CountValue
                        ' The sum telescopes to t(CountValue) - t(1); the ticks in between cancel
                        ' out.
                        Sum = Sum + t(IDist) - t(IDist - 1)
                    Next

                    ' The divisor is CountValue rather than the number of gaps. Ticks 0, 0.01,
                    ' 0.02 and 0.03 give Sum 0.03 and Distance 0.0075.
                    Distance = Sum / CountValue

                    IDist = CInt(Floor(MathHelper.Log10(Distance)))

                    ' If the floored MathHelper.Log10 result is -3, Decimals becomes 4. A floor of
                    ' 0 or more gives 2, and anything below -9 is capped at 10.
                    If IDist >= 0 Then
                        Decimals = 2
                    Else
                        Decimals = Abs(IDist) + 1
                        If Decimals > 10 Then
                            Decimals = 10
                        End If
                    End If
                End If
            End If
        End If

        ComputeDecimals = Decimals

    End Function

    ''' <summary>
    ''' The dialog edits a clone of FillBack. The caller's fill is replaced only when Cancelled is
    ''' false, and the form is disposed either way.
    ''' </summary>
    Public Sub ShowFillDialog(ByRef FillBack As ChartStructures.FillStructure)

        Dim f As BRAVATRO.FillColorFrm = AppContext.ChartFormFactory.GetFillColorFrm()
        f.Fill = CType(FillBack.Clone(), ChartStructures.FillStructure)

        AppContext.ChartFormFactory.GetFillColorFrm().ShowDialog()
        If Not AppContext.ChartFormFactory.GetFillColorFrm().Cancelled Then
            FillBack = CType(AppContext.ChartFormFactory.GetFillColorFrm().Fill.Clone(), ChartStructures.FillStructure)

        End If

        AppContext.ChartFormFactory.GetFillColorFrm().Dispose()

    End Sub

    ''' <summary>
    ''' Returns a power of ten that brings a positive XData to about 10 to 100. For example, 5 gives
    ''' 10 (scaled 50), 50 gives 1 and 500 gives 0.1. WhichScale 0 and 1 differ only at exact powers
    ''' of ten: for XData 10, scale 0 gives 1 (scaled 10) and scale 1 gives 10 (scaled 100). Zero or
    ''' negative XData, or any other WhichScale, returns 1.
    ''' </summary>
    Public Function GetScaleFactor(ByVal WhichScale As Integer, ByVal XData As Double) As Double

        Dim Factor As Double
        Dim Exponent As Integer
        Dim XTemp As Decimal

        Factor = 1
        XTemp = CDec(XData)

        Select Case WhichScale

            Case 0

                ' Below 1, the factor is 10 raised to one minus the floored MathHelper.Log10
                ' result. A floor of -2 gives a factor of 1000.
                If XData > 0 Then
                    If XData < 1 Then
                        Exponent = CInt(Floor(MathHelper.Log10(XData)))
                        Factor = 10 ^ (1 - Exponent)
                    ElseIf XData = 1 Then
                        ' Exactly 1 maps to 100 rather than 10, so the scaled value is 100.
                        Factor = 100
                    ElseIf XData < 10 Then
                        Factor = 10
                    ElseIf XData < 100 Then
                        Factor = 1
                    ElseIf XData < 1000 Then
                        Factor = 0.1
                    ElseIf XData < 10000 Then
                        Factor = 0.01
                    ElseIf XData < 100000 Then
                        Factor = 0.001
                    ElseIf XData < 1000000.0# Then
                        Factor = 0.0001
                    ElseIf XData < 10000000 Then
                        Factor = 0.00001
                    Else
                        ' From 10,000,000 up, the exponent rule used below 1 applies again. The
                        ' explicit bands above only cover values under that bound.
                        Exponent = CInt(Floor(MathHelper.Log10(XData)))
                        Factor = 10 ^ (1 - Exponent)
                    End If
                End If

            Case 1

                If XData > 0 Then
                    If XData < 1 Then
                        Exponent = CInt(Floor(MathHelper.Log10(XData)))
                        Factor = 10 ^ (1 - Exponent)
                    ElseIf XData = 1 Then
                        Factor = 100
                    ElseIf XData <= 10 Then
                        Factor = 10
                    ElseIf XData <= 100 Then
                        Factor = 1
                    ElseIf XData <= 1000 Then
                        Factor = 0.1
                    ElseIf XData <= 10000 Then
                        Factor = 0.01
                    ElseIf XData <= 100000 Then
                        Factor = 0.001
                    ElseIf XData <= 1000000.0# Then
                        Factor = 0.0001
                    ElseIf XData <= 10000000 Then
                        Factor = 0.00001
                    Else
                        ' This is the same open-ended rule as in scale 0. Both scales therefore
                        ' agree for every value above 10,000,000.
                        Exponent = CInt(Floor(MathHelper.Log10(XData)))
                        Factor = 10 ^ (1 - Exponent)
                    End If

                End If

        End Select

        GetScaleFactor = Factor

    End Function

    ''' <summary>
    ''' Which parts of an axis show: the first flag when its line is active, the second when its line or its
    ''' labels (Ref) are active.
    ''' </summary>
    Public Sub DoubleLineAxisAdj(ByVal lineActive As Integer, ByVal labelsActive As Integer, ByRef showLine As Integer, ByRef showLabels As Integer)
        ' For example, lineActive 0 and labelsActive 5 give showLine 0 and showLabels 1. Any
        ' nonzero input counts as active, and the outputs are only ever 0 or 1.
        showLine = If(lineActive <> 0, 1, 0)
        showLabels = If(lineActive <> 0 Or labelsActive <> 0, 1, 0)
    End Sub

    Public Sub SetAxisVisibility(ByRef PlotType As ChartStructures.ScatterPlotType)

        ' Axis(3) feeds ShowAxis(0) and (1), and Axis(0) feeds ShowAxis(3) and then (2), with the
        ' line flag first in each call. The five overloads repeat these two calls for different
        ' plot structures, so a change here has to be copied to each of them.
        DoubleLineAxisAdj(PlotType.Axis(3).Line.Active, PlotType.Axis(3).Ref.Active, PlotType.Meta.ShowAxis(0), PlotType.Meta.ShowAxis(1))
        DoubleLineAxisAdj(PlotType.Axis(0).Line.Active, PlotType.Axis(0).Ref.Active, PlotType.Meta.ShowAxis(3), PlotType.Meta.ShowAxis(2))

    End Sub
    Public Sub SetAxisVisibility(ByRef PlotType As BarAreaPlots.BAPlotType)

        DoubleLineAxisAdj(PlotType.Axis(3).Line.Active, PlotType.Axis(3).Ref.Active, PlotType.Meta.ShowAxis(0), PlotType.Meta.ShowAxis(1))
        DoubleLineAxisAdj(PlotType.Axis(0).Line.Active, PlotType.Axis(0).Ref.Active, PlotType.Meta.ShowAxis(3), PlotType.Meta.ShowAxis(2))

    End Sub
    Public Sub SetAxisVisibility(ByRef PlotType As DoseResponsePlots.DRPlotType)

        DoubleLineAxisAdj(PlotType.Axis(3).Line.Active, PlotType.Axis(3).Ref.Active, PlotType.Meta.ShowAxis(0), PlotType.Meta.ShowAxis(1))
        DoubleLineAxisAdj(PlotType.Axis(0).Line.Active, PlotType.Axis(0).Ref.Active, PlotType.Meta.ShowAxis(3), PlotType.Meta.ShowAxis(2))

    End Sub
    Public Sub SetAxisVisibility(ByRef PlotType As ChartStructures.PieChartType)

        DoubleLineAxisAdj(PlotType.Axis(3).Line.Active, PlotType.Axis(3).Ref.Active, PlotType.Meta.ShowAxis(0), PlotType.Meta.ShowAxis(1))
        DoubleLineAxisAdj(PlotType.Axis(0).Line.Active, PlotType.Axis(0).Ref.Active, PlotType.Meta.ShowAxis(3), PlotType.Meta.ShowAxis(2))

    End Sub
    Public Sub SetAxisVisibility(ByRef PlotType As ChartStructures.RosePlotType)

        DoubleLineAxisAdj(PlotType.Axis(3).Line.Active, PlotType.Axis(3).Ref.Active, PlotType.Meta.ShowAxis(0), PlotType.Meta.ShowAxis(1))
        DoubleLineAxisAdj(PlotType.Axis(0).Line.Active, PlotType.Axis(0).Ref.Active, PlotType.Meta.ShowAxis(3), PlotType.Meta.ShowAxis(2))

    End Sub

    ''' <summary>
    ''' Returns FontSize * 11 / 6 plus a step that grows with the font band. For FontSize 12 the
    ''' band adds 2: 132 / 6 = 22, giving 24. For 10 the value is 18.33 + 2 = 20.33, which CInt
    ''' rounds to 20. Zero, negative sizes and sizes above 100 fall into Case Else and add 6.
    ''' </summary>
    Public Function ComputeLabelSpacing(ByVal FontSize As Integer) As Integer

        Dim Phantom As Integer

        Select Case FontSize
            Case 1 To 7
                Phantom = 1
            Case 8 To 15
                Phantom = 2
            Case 16 To 29
                Phantom = 3
            Case 30 To 50
                Phantom = 4
            Case 51 To 100
                Phantom = 5
            Case Else
                Phantom = 6
        End Select

        ComputeLabelSpacing = CInt((FontSize * 11) / 6 + Phantom)

    End Function

    ''' <summary>
    ''' Label is rebuilt with entries from index 1, and CountValue counts the entries written. The
    ''' final ReDim Preserve trims Label to that upper bound.
    ''' </summary>
    Public Sub GetUniqueStrings(ByRef CountValue As Integer, ByRef Label() As String)

        Dim MainValue As String
        Dim i As Integer
        Dim n As Integer
        Dim m As Integer
        Dim MC As Integer
        Dim WrkLabPass() As Object

        ReDim WrkLabPass(i)
        MC = 0

        For n = 0 To i - 1
            If MainValue <> "" Then
                MC = MC + 1
                WrkLabPass(MC) = MainValue
            End If
        Next

        ReDim Label(i)
        CountValue = 0

        For n = 0 To i - 1
            If MainValue <> "" Then
                For m = 1 To MC
                    If MainValue = WrkLabPass(m) Then
                        CountValue = CountValue + 1
                        Label(CountValue) = MainValue
                        Exit For
                    End If
                Next
            End If
        Next

        ReDim Preserve Label(CountValue)

        ReDim WrkLabPass(0)
        MainValue = ""

    End Sub

    ''' <summary>
    ''' Fills Result(1..Count) with ticks from Rows to Cols. Both ends are scaled by GetScaleFactor
    ''' and the span is brought to about 10 to 100. An exact match in the table below picks a step
    ''' that divides the span evenly, and any other span is split into quarters. Inner ticks are
    ''' scaled back and passed with Rows to MathHelper.RoundSum. Example: Rows 0 and Cols 50 give
    ''' factors of 1 and a Distance of 50, so the ticks are 0, 10, 20, 30, 40 and 50.
    ''' </summary>
    Public Sub ComputeTickValues(ByVal Rows As Double, ByVal Cols As Double, ByRef Count As Integer, ByRef Result() As Double)

        Dim t() As Double
        Dim ScaledCols As Double
        Dim ScaledRows As Double
        Dim Ratio As Object
        Dim Cols1 As Double
        Dim Rows1 As Double
        Dim Range As Double
        Dim Distance As Double
        Dim Project As Double
        Dim s1 As Double
        Dim Quarter As Double
        Dim i As Integer

        Rows1 = GetScaleFactor(0, Rows)
        Cols1 = GetScaleFactor(1, Cols)

        ' Ratio is MathHelper.MinValue of the two factors. The same Ratio is applied to both ends
        ' so they keep their relative size.
        Ratio = MathHelper.MinValue(Rows1, Cols1)
        ScaledCols = Cols * Ratio
        ScaledRows = Rows * Ratio

        Range = ScaledCols - ScaledRows
        Project = GetScaleFactor(1, Range)
        ' Distance is the scaled span brought into the GetScaleFactor range. For example, a scaled
        ' span of 5 gets Project 10 and a Distance of 50.
        Distance = Range * Project

        ' Select Case on a Double needs an exact match, so a Distance of 49.999 goes to Case Else.
        Select Case Distance

            Case 10
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 2
                t(2) = 4
                t(3) = 6
                t(4) = 8
                t(5) = 10
            Case 12
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 2
                t(2) = 4
                t(3) = 6
                t(4) = 8
                t(5) = 10
                t(6) = 12
            Case 14
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 2
                t(2) = 4
                t(3) = 6
                t(4) = 8
                t(5) = 10
                t(6) = 12
                t(7) = 14
            Case 15
                Count = 4
                ReDim t(3)
                t(0) = 0
                t(1) = 5
                t(2) = 10
                t(3) = 15
            Case 16
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 4
                t(2) = 8
                t(3) = 12
                t(4) = 16
            Case 18
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 3
                t(2) = 6
                t(3) = 9
                t(4) = 12
                t(5) = 15
                t(6) = 18
            Case 20
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 5
                t(2) = 10
                t(3) = 15
                t(4) = 20
            Case 21
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 3
                t(2) = 6
                t(3) = 9
                t(4) = 12
                t(5) = 15
                t(6) = 18
                t(7) = 21
            Case 24
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 4
                t(2) = 8
                t(3) = 12
                t(4) = 16
                t(5) = 20
                t(6) = 24
            Case 25
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 5
                t(2) = 10
                t(3) = 15
                t(4) = 20
                t(5) = 25
            Case 26
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 6.5
                t(2) = 13
                t(3) = 19.5
                t(4) = 26
            Case 27
                Count = 10
                ReDim t(9)
                t(0) = 0
                t(1) = 3
                t(2) = 6
                t(3) = 9
                t(4) = 12
                t(5) = 15
                t(6) = 18
                t(7) = 21
                t(8) = 24
                t(9) = 27
            Case 28
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 7
                t(2) = 14
                t(3) = 21
                t(4) = 28
            Case 30
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 5
                t(2) = 10
                t(3) = 15
                t(4) = 20
                t(5) = 25
                t(6) = 30
            Case 32
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 8
                t(2) = 16
                t(3) = 24
                t(4) = 32
            Case 35
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 5
                t(2) = 10
                t(3) = 15
                t(4) = 20
                t(5) = 25
                t(6) = 30
                t(7) = 35
            Case 36
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 6
                t(2) = 12
                t(3) = 18
                t(4) = 24
                t(5) = 30
                t(6) = 36
            Case 39
                Count = 4
                ReDim t(3)
                t(0) = 0
                t(1) = 13
                t(2) = 26
                t(3) = 39
            Case 40
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 10
                t(2) = 20
                t(3) = 30
                t(4) = 40
            Case 42
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 6
                t(2) = 12
                t(3) = 18
                t(4) = 24
                t(5) = 30
                t(6) = 36
                t(7) = 42
            Case 44
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 11
                t(2) = 22
                t(3) = 33
                t(4) = 44
            Case 45
                Count = 4
                ReDim t(3)
                t(0) = 0
                t(1) = 15
                t(2) = 30
                t(3) = 45
            Case 48
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 8
                t(2) = 16
                t(3) = 24
                t(4) = 32
                t(5) = 40
                t(6) = 48
            Case 49
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 7
                t(2) = 14
                t(3) = 21
                t(4) = 28
                t(5) = 35
                t(6) = 42
                t(7) = 49
            Case 50
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 10
                t(2) = 20
                t(3) = 30
                t(4) = 40
                t(5) = 50
            Case 51
                Count = 4
                ReDim t(3)
                t(0) = 0
                t(1) = 17
                t(2) = 34
                t(3) = 51
            Case 52
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 13
                t(2) = 26
                t(3) = 39
                t(4) = 52
            Case 54
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 9
                t(2) = 18
                t(3) = 27
                t(4) = 36
                t(5) = 45
                t(6) = 54
            Case 55
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 11
                t(2) = 22
                t(3) = 33
                t(4) = 44
                t(5) = 55
            Case 56
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 8
                t(2) = 16
                t(3) = 24
                t(4) = 32
                t(5) = 40
                t(6) = 48
                t(7) = 56
            Case 57
                Count = 4
                ReDim t(3)
                t(0) = 0
                t(1) = 19
                t(2) = 38
                t(3) = 57
            Case 60
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 10
                t(2) = 20
                t(3) = 30
                t(4) = 40
                t(5) = 50
                t(6) = 60
            Case 63
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 9
                t(2) = 18
                t(3) = 27
                t(4) = 36
                t(5) = 45
                t(6) = 54
                t(7) = 63
            Case 64
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 16
                t(2) = 32
                t(3) = 48
                t(4) = 64
            Case 65
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 13
                t(2) = 26
                t(3) = 39
                t(4) = 52
                t(5) = 65
            Case 66
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 11
                t(2) = 22
                t(3) = 33
                t(4) = 44
                t(5) = 55
                t(6) = 66
            Case 70
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 10
                t(2) = 20
                t(3) = 30
                t(4) = 40
                t(5) = 50
                t(6) = 60
                t(7) = 70
            Case 72
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 12
                t(2) = 24
                t(3) = 36
                t(4) = 48
                t(5) = 60
                t(6) = 72
            Case 75
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 15
                t(2) = 30
                t(3) = 45
                t(4) = 60
                t(5) = 75
            Case 76
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 19
                t(2) = 38
                t(3) = 57
                t(4) = 76
            Case 77
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 11
                t(2) = 22
                t(3) = 33
                t(4) = 44
                t(5) = 55
                t(6) = 66
                t(7) = 77
            Case 78
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 13
                t(2) = 26
                t(3) = 39
                t(4) = 52
                t(5) = 65
                t(6) = 78
            Case 80
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 20
                t(2) = 40
                t(3) = 60
                t(4) = 80
            Case 81
                Count = 4
                ReDim t(3)
                t(0) = 0
                t(1) = 27
                t(2) = 54
                t(3) = 81
            Case 84
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 14
                t(2) = 28
                t(3) = 42
                t(4) = 56
                t(5) = 70
                t(6) = 84
            Case 85
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 17
                t(2) = 34
                t(3) = 51
                t(4) = 68
                t(5) = 84
            Case 88
                Count = 5
                ReDim t(4)
                t(0) = 0
                t(1) = 22
                t(2) = 44
                t(3) = 66
                t(4) = 88
            Case 90
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 15
                t(2) = 30
                t(3) = 45
                t(4) = 60
                t(5) = 75
                t(6) = 90
            Case 95
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 19
                t(2) = 38
                t(3) = 57
                t(4) = 76
                t(5) = 95
            Case 96
                Count = 7
                ReDim t(6)
                t(0) = 0
                t(1) = 16
                t(2) = 32
                t(3) = 48
                t(4) = 64
                t(5) = 80
                t(6) = 96
            Case 98
                Count = 8
                ReDim t(7)
                t(0) = 0
                t(1) = 14
                t(2) = 28
                t(3) = 42
                t(4) = 56
                t(5) = 70
                t(6) = 84
                t(7) = 98
            Case 100
                Count = 6
                ReDim t(5)
                t(0) = 0
                t(1) = 20
                t(2) = 40
                t(3) = 60
                t(4) = 80
                t(5) = 100

            ' A span with no table entry gets five evenly spaced ticks. Distance 13 gives 0, 3.25,
            ' 6.5, 9.75 and 13.
            Case Else
                Quarter = Distance / 4
                ReDim t(4)
                Count = 5
                t(0) = 0
                t(1) = 1 * Quarter
                t(2) = 2 * Quarter
                t(3) = 3 * Quarter
                t(4) = Distance
        End Select

        ' Result is sized to Count and used from index 1. t is 0-based, so Result(i) takes t(i -
        ' 1).
        ReDim Result(Count)

        ' s1 undoes both scalings. With Project 10 and Ratio 1, a table step of 10 becomes 1 in
        ' data units.
        If Project <> 0 And Cols1 <> 0 Then
            s1 = (1 / Project) / Ratio
        Else
            s1 = 1
        End If

        ' The two ends come from the raw inputs, not from t, so they are exact. Only Result(2) to
        ' Result(Count - 1) come from the table.
        Result(1) = Rows
        Result(Count) = Cols
        For i = 2 To Count - 1
            Result(i) = MathHelper.RoundSum(t(i - 1) * s1, Rows)
        Next

    End Sub

    ''' <summary>
    ''' Builds automatic reference ticks. The input range comes from fixed plot limits, or from the
    ''' data range widened by MinLine and MaxLine. Meta goes to ChartHelpers.DoMeta, and its
    ''' NumTicks and X are then read as the ticks. Minimum and Maximum are reset from those ticks
    ''' wherever no plot limit is given. For Scale 1, the ticks inside Minimum..Maximum are kept and
    ''' labelled. ZLabFmt is ByVal, so the rebuilt format stays local.
    ''' </summary>
    Public Sub ComputeLinearRefs(ByVal LabScale As Double, ByRef Axis As ChartStructures.AxisParmsType, ByVal ZLabFmt As String)

        Dim Meta As ChartStructures.MetaRefNumbersType
        Dim i As Integer
        Dim j As Integer

        Meta.DecimalsIn = Axis.Ref.DecimalsIn
        ' MinMaxFixed works as bits: 1 when MinPlot is given, plus 2 when MaxPlot is given, so
        ' both limits give 3.
        Meta.MinMaxFixed = 0

        ' When MinPlot is -1.7E+308, the data Minimum is used, lowered by MinLine or MaxLine if
        ' either is below it. A line equal to -1.7E+308 or ReportSettings.cdEND_FIXED is ignored.
        If Axis.Ref.MinPlot = -1.7E+308 Then
            Meta.InMin = Axis.Ref.Minimum
            Select Case Axis.Ref.MinLine
                Case -1.7E+308

                Case ReportSettings.cdEND_FIXED

                Case Else
                    If Axis.Ref.MinLine < Meta.InMin Then
                        Meta.InMin = Axis.Ref.MinLine
                    End If
            End Select

            Select Case Axis.Ref.MaxLine
                Case -1.7E+308

                Case ReportSettings.cdEND_FIXED

                Case Else
                    If Axis.Ref.MaxLine < Meta.InMin Then
                        Meta.InMin = Axis.Ref.MaxLine
                    End If
            End Select
        Else
            Meta.InMin = Axis.Ref.MinPlot
            Meta.MinMaxFixed = 1
        End If

        ' This mirrors the minimum side: the data Maximum is raised by either line value that
        ' exceeds it, with the same two values ignored.
        If Axis.Ref.MaxPlot = -1.7E+308 Then
            Meta.InMax = Axis.Ref.Maximum
            Select Case Axis.Ref.MinLine
                Case -1.7E+308

                Case ReportSettings.cdEND_FIXED

                Case Else
                    If Axis.Ref.MinLine > Meta.InMax Then
                        Meta.InMax = Axis.Ref.MinLine
                    End If
            End Select

            Select Case Axis.Ref.MaxLine
                Case -1.7E+308

                Case ReportSettings.cdEND_FIXED

                Case Else
                    If Axis.Ref.MaxLine > Meta.InMax Then
                        Meta.InMax = Axis.Ref.MaxLine
                    End If
            End Select
        Else
            Meta.InMax = Axis.Ref.MaxPlot
            Meta.MinMaxFixed = Meta.MinMaxFixed + 2
        End If

        ' The ticks are chosen from InMin, InMax, MinMaxFixed and DecimalsIn. Meta is used from
        ' here on as the source of tick values.
        ChartHelpers.DoMeta(Meta)

        RankUtilities.SortValues2(Meta.NumTicks, Meta.X)

        ' With fewer than two ticks the axis falls back to 0..10 with ticks 1 to 10, so later
        ' steps always have ticks to label.
        If Meta.NumTicks < 2 Then

            Axis.Ref.Minimum = 0 'Renormalize values
            Axis.Ref.Maximum = 10
            Meta.NumTicks = 10
            ReDim Meta.X(Meta.NumTicks)
            For i = 1 To 10
                Meta.X(i) = i
            Next
        Else
            ' Each end comes from the outer tick unless its plot limit was given. A given limit is
            ' kept even when Meta's ticks reach past it.
            If Axis.Ref.MinPlot = -1.7E+308 Then
                If Axis.Ref.MaxPlot = -1.7E+308 Then
                    ' Use Meta
                    Axis.Ref.Minimum = Meta.X(1) 'Renormalize values
                    Axis.Ref.Maximum = Meta.X(Meta.NumTicks)
                Else
                    Axis.Ref.Minimum = Meta.X(1) 'Renormalize values
                    Axis.Ref.Maximum = Axis.Ref.MaxPlot
                End If
            Else
                If Axis.Ref.MaxPlot = -1.7E+308 Then
                    Axis.Ref.Minimum = Axis.Ref.MinPlot 'Renormalize values
                    Axis.Ref.Maximum = Meta.X(Meta.NumTicks)
                Else
                    Axis.Ref.Minimum = Axis.Ref.MinPlot 'Renormalize values
                    Axis.Ref.Maximum = Axis.Ref.MaxPlot
                End If
            End If

        End If 'Meta.NumTicks < 2 Then

        ' DecimalsIn holds the wanted decimal count plus one, with 0 meaning automatic. DecimalsIn
        ' 3 gives 2 decimals.
        If Axis.Ref.DecimalsIn = 0 Then
            Axis.Ref.Decimals = ComputeDecimals(Axis.Ref.MajorType, Meta.NumTicks, Meta.X)
        Else
            Axis.Ref.Decimals = Axis.Ref.DecimalsIn - 1
        End If

        Axis.Ref.NumRefs = Meta.NumTicks

        ReDim Axis.Ref.RefLab(Axis.Ref.NumRefs)
        ReDim Axis.Ref.RefValue(Axis.Ref.NumRefs)

        j = 0

        ' Only Scale 1 fills RefValue and RefLab here. For any other Scale they stay sized to
        ' NumTicks with default contents.
        Select Case Axis.Scale

            Case 1

                ' When the incoming format ends in table string 29083, that suffix is kept on the
                ' rebuilt format.
                If ZLabFmt.EndsWith(StringTable2.GetText(29083)) Then
                    ZLabFmt = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.Decimals, 20, True) & StringTable2.GetText(29083)
                Else
                    ZLabFmt = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.Decimals, 20, True)
                End If

                For i = 1 To Meta.NumTicks
                    ' Ticks outside Minimum..Maximum are dropped, which happens when a given
                    ' MinPlot or MaxPlot narrows the range. j counts the ticks kept.
                    If Axis.Ref.Minimum <= Meta.X(i) And Meta.X(i) <= Axis.Ref.Maximum Then
                        j = j + 1
                        Axis.Ref.RefValue(j) = Meta.X(i)
                        ' A nonzero LabScale labels each tick as a percentage of LabScale. A value
                        ' of 25 with LabScale 200 is shown as 12.5.
                        If LabScale = 0 Then
                            Axis.Ref.RefLab(j) = PlotCalculations.FormatLabel(Axis.Ref.RefValue(j), ZLabFmt)
                        Else
                            Axis.Ref.RefLab(j) = PlotCalculations.FormatLabel((Axis.Ref.RefValue(j) / LabScale) * 100, ZLabFmt)
                        End If
                    End If
                Next

                ' MajorCount and NumRefs both become the kept count, and the arrays are trimmed so
                ' that index j is the last one used.
                Axis.Ref.MajorCount = j
                Axis.Ref.NumRefs = j
                ReDim Preserve Axis.Ref.RefLab(Axis.Ref.NumRefs)
                ReDim Preserve Axis.Ref.RefValue(Axis.Ref.NumRefs)

        End Select 'Axis.Scale

    End Sub

    ''' <summary>
    ''' Places Ref.MajorCount evenly spaced references from ZBeg to ZEnd, with both ends included.
    ''' ZBeg and ZEnd are MinRefPt and MaxRefPt when given, otherwise Minimum and Maximum. Example:
    ''' 0 to 10 with MajorCount 5 gives 0, 2.5, 5, 7.5 and 10. Points outside Minimum..Maximum are
    ''' dropped, and MajorCount ends as the number kept.
    ''' </summary>
    Public Sub ComputeFixedRefs(ByVal LabScale As Double, ByRef Axis As ChartStructures.AxisParmsType, ByVal ZLabFmt As String)

        Dim Meta As ChartStructures.MetaRefNumbersType

        Dim i As Integer
        Dim Lx As Integer
        Dim ZEnd As Double
        Dim ZBeg As Double
        Dim XNow As Double
        Dim ZTemp As Double

        'First, test for reversal of PlotMin and PlotMax
        If (Axis.Ref.MinRefPt <> -1.7E+308) And (Axis.Ref.MaxRefPt <> -1.7E+308) Then
            ' Equal reference points are widened to a unit span centred on them, so 5 becomes 4.5
            ' to 5.5. Reversed points are swapped. Both changes are written back into Axis.
            If Axis.Ref.MaxRefPt = Axis.Ref.MinRefPt Then
                Axis.Ref.MaxRefPt = Axis.Ref.MinRefPt + 0.5
                Axis.Ref.MinRefPt = Axis.Ref.MaxRefPt - 1
            ElseIf Axis.Ref.MinRefPt > Axis.Ref.MaxRefPt Then
                ZTemp = Axis.Ref.MaxRefPt
                Axis.Ref.MaxRefPt = Axis.Ref.MinRefPt
                Axis.Ref.MinRefPt = ZTemp
            End If
        End If

        If Axis.Ref.MinRefPt = -1.7E+308 Then
            ZBeg = Axis.Ref.Minimum
        Else
            ZBeg = Axis.Ref.MinRefPt
        End If

        If Axis.Ref.MaxRefPt = -1.7E+308 Then
            ZEnd = Axis.Ref.Maximum
        Else
            ZEnd = Axis.Ref.MaxRefPt
        End If

        ' The chosen ends are widened the same way, so the points below never collapse onto a
        ' single value.
        If ZEnd = ZBeg Then
            ZEnd = ZBeg + 0.5
            ZBeg = ZEnd - 1
        End If

        ' At least two references are required, so the divisor MajorCount - 1 below is never zero.
        If Axis.Ref.MajorCount <= 1 Then
            Axis.Ref.MajorCount = 2
        End If

        Axis.Ref.NumRefs = Axis.Ref.MajorCount
        ReDim Axis.Ref.RefLab(Axis.Ref.NumRefs)
        ReDim Axis.Ref.RefValue(Axis.Ref.NumRefs)

        Select Case Axis.Scale

            Case 1
                'We are going to get new values for these arrays
                Meta.DecimalsIn = Axis.Ref.DecimalsIn

                ' Here Meta only holds scratch values in X and DecimalsIn; DoMeta is not called.
                ReDim Meta.X(Axis.Ref.MajorCount)

                i = 0

                For Lx = 1 To Axis.Ref.MajorCount
                    ' The ends are assigned directly rather than computed, so rounding cannot move
                    ' them off ZBeg and ZEnd.
                    If Lx = 1 Then
                        XNow = ZBeg
                    ElseIf Lx = Axis.Ref.MajorCount Then
                        XNow = ZEnd
                    Else
                        XNow = ZBeg + ((ZEnd - ZBeg) * (Lx - 1)) / (Axis.Ref.MajorCount - 1)
                    End If
                    ' The filter uses Minimum and Maximum, not ZBeg and ZEnd. Reference points set
                    ' outside the axis range therefore lose their end ticks.
                    If Axis.Ref.Minimum <= XNow And XNow <= Axis.Ref.Maximum Then
                        i = i + 1
                        Meta.X(i) = XNow
                    End If
                Next

                Axis.Ref.MajorCount = i
                Axis.Ref.NumRefs = i
                Meta.NumTicks = i

                ' Decimals are computed only from the kept points, so dropped points do not affect
                ' the label precision.
                If Axis.Ref.DecimalsIn = 0 Then
                    Axis.Ref.Decimals = ComputeDecimals(Axis.Ref.MajorType, Meta.NumTicks, Meta.X)
                Else
                    Axis.Ref.Decimals = Axis.Ref.DecimalsIn - 1
                End If

                If ZLabFmt.EndsWith(StringTable2.GetText(29083)) Then
                    ZLabFmt = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.Decimals, 20, True) & StringTable2.GetText(29083)
                Else
                    ZLabFmt = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.Decimals, 20, True)
                End If

                ' MajorCount now equals the kept count. The arrays sized before the loop are at
                ' least this long, and entries past it keep default contents.
                For i = 1 To Axis.Ref.MajorCount
                    Axis.Ref.RefValue(i) = Meta.X(i)
                    If LabScale = 0 Then
                        Axis.Ref.RefLab(i) = PlotCalculations.FormatLabel(Axis.Ref.RefValue(i), ZLabFmt)
                    Else
                        Axis.Ref.RefLab(i) = PlotCalculations.FormatLabel((Axis.Ref.RefValue(i) / LabScale) * 100, ZLabFmt)
                    End If
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Places references from ZBeg upward every MajorUnit, starting from MajorUnitIn. MajorUnitType
    ''' 0 caps the step count at 500 by enlarging the unit. Type 1 rescales the unit by powers of
    ''' ten until the axis range holds between 2 and 20 steps. A first pass counts steps up to ZEnd.
    ''' For Scale 1, a second pass regenerates the values into Meta.X and labels them.
    ''' </summary>
    Public Sub ComputeStepRefs(ByVal LabScale As Double, ByRef Axis As ChartStructures.AxisParmsType, ByVal ZLabFmt As String)

        Dim Meta As ChartStructures.MetaRefNumbersType
        Dim i As Integer
        Dim Lx As Integer
        Dim XTemp, ZBeg, ZEnd, Lx1, L2 As Double
        Dim UpperLimit As Double
        Dim LowerLimit As Double
        Dim FoundLow As Boolean
        Dim FoundHigh As Boolean
        Dim XNow As Double

        'First, test for reversal of PlotMin and PlotMax
        If (Axis.Ref.MinRefPt <> -1.7E+308) And (Axis.Ref.MaxRefPt <> -1.7E+308) Then
            ' Equal reference points are widened to a unit span and reversed ones are swapped,
            ' both written back to Axis, as in ComputeFixedRefs.
            If Axis.Ref.MaxRefPt = Axis.Ref.MinRefPt Then
                Axis.Ref.MaxRefPt = Axis.Ref.MinRefPt + 0.5
                Axis.Ref.MinRefPt = Axis.Ref.MaxRefPt - 1
            ElseIf Axis.Ref.MinRefPt > Axis.Ref.MaxRefPt Then
                L2 = Axis.Ref.MaxRefPt
                Axis.Ref.MaxRefPt = Axis.Ref.MinRefPt
                Axis.Ref.MinRefPt = L2
            End If
        End If

        If Axis.Ref.MinRefPt = -1.7E+308 Then
            ZBeg = Axis.Ref.Minimum
        Else
            ZBeg = Axis.Ref.MinRefPt
        End If

        If Axis.Ref.MaxRefPt = -1.7E+308 Then
            ZEnd = Axis.Ref.Maximum
        Else
            ZEnd = Axis.Ref.MaxRefPt
        End If

        If ZEnd = ZBeg Then
            ZEnd = ZBeg + 0.5
            ZBeg = ZEnd - 1
        End If

        ' XTemp is the whole axis range, not the ZBeg..ZEnd span, so the unit is sized to the
        ' axis.
        XTemp = Axis.Ref.Maximum - Axis.Ref.Minimum
        Axis.Ref.MajorUnit = Axis.Ref.MajorUnitIn
        ' A negative unit is flipped and a zero unit becomes 1, so the stepping loops below always
        ' move upward.
        If Axis.Ref.MajorUnit < 0 Then
            Axis.Ref.MajorUnit = -Axis.Ref.MajorUnit
        End If

        If Axis.Ref.MajorUnit = 0 Then
            Axis.Ref.MajorUnit = 1
        End If

        Lx1 = XTemp / Axis.Ref.MajorUnit

        Select Case Axis.Ref.MajorUnitType
            Case 0

                ' Example: a range of 1000 with unit 1 is 1000 steps, so the unit becomes 1000 /
                ' 500 = 2.
                If Lx1 > 500 Then
                    Lx1 = 500
                    Axis.Ref.MajorUnit = XTemp / Lx1
                End If
            Case 1
                UpperLimit = 20
                LowerLimit = 2
                ' Example: a range of 1 with unit 1 is one step, which is below 2, so the unit
                ' becomes 0.1 and the range holds 10 steps. In the other direction, a range of 100
                ' with unit 1 is 100 steps, which is above 20, so the unit becomes 10.
                If Lx1 < LowerLimit Then
                    FoundLow = False
                    For Lx = 2 To 100
                        Axis.Ref.MajorUnit = Axis.Ref.MajorUnit / 10
                        Lx1 = XTemp / Axis.Ref.MajorUnit

                        If Lx1 > LowerLimit Then
                            FoundLow = True
                            Exit For
                        End If
                    Next

                    ' If 99 divisions by ten never yield more than 2 steps, the unit becomes a
                    ' third of the range. The branch for too many steps below uses the same
                    ' fallback.
                    If FoundLow = False Then
                        Axis.Ref.MajorUnit = XTemp / 3
                    End If

                ElseIf Lx1 > UpperLimit Then
                    FoundHigh = False

                    For Lx = 2 To 100
                        Axis.Ref.MajorUnit = Axis.Ref.MajorUnit * 10

                        Lx1 = XTemp / Axis.Ref.MajorUnit

                        If Lx1 < UpperLimit Then
                            FoundHigh = True
                            Exit For
                        End If
                    Next

                    If FoundHigh = False Then
                        Axis.Ref.MajorUnit = XTemp / 3
                    End If
                End If
        End Select

        Axis.Ref.MajorCount = 0

        ' This pass counts references up to ZEnd into MajorCount and ends after 99 steps at most.
        ' A step that overshoots ZEnd is not counted.
        XNow = ZBeg
        For Lx = 2 To 100
            XNow = XNow + Axis.Ref.MajorUnit
            Axis.Ref.MajorCount = Lx

            If XNow > ZEnd Then
                Axis.Ref.MajorCount = Axis.Ref.MajorCount - 1
                Exit For
            ElseIf XNow = ZEnd Then
                Exit For
            End If
        Next

        ' These sizes apply to Scale values other than 1. The Scale 1 branch recounts the
        ' references and resizes the arrays again.
        Axis.Ref.NumRefs = Axis.Ref.MajorCount
        ReDim Axis.Ref.RefLab(Axis.Ref.MajorCount)
        ReDim Axis.Ref.RefValue(Axis.Ref.MajorCount)

        Select Case Axis.Scale

            Case 1
                'We are going to get new values for these arrays
                Meta.DecimalsIn = Axis.Ref.DecimalsIn

                ' Meta.X has room for 2000 references. Values are kept while they lie within
                ' Minimum..ZEnd, and the loop ends once a value passes Maximum.
                Axis.Ref.MajorCount = 2000
                ReDim Meta.X(Axis.Ref.MajorCount)
                i = 0

                For Lx = 1 To Axis.Ref.MajorCount
                    If Lx = 1 Then
                        XNow = ZBeg
                    Else
                        XNow = XNow + Axis.Ref.MajorUnit
                    End If
                    ' The lower test uses Minimum while the upper test uses ZEnd. A ZBeg below
                    ' Minimum still steps upward until values enter the axis.
                    If Axis.Ref.Minimum <= XNow And XNow <= ZEnd Then
                        i = i + 1
                        Meta.X(i) = XNow
                    ElseIf XNow > Axis.Ref.Maximum Then
                        Exit For
                    End If
                Next

                Axis.Ref.MajorCount = i
                Axis.Ref.NumRefs = i
                Meta.NumTicks = i

                If Axis.Ref.DecimalsIn = 0 Then
                    Axis.Ref.Decimals = ComputeDecimals(Axis.Ref.MajorType, Meta.NumTicks, Meta.X)
                Else
                    Axis.Ref.Decimals = Axis.Ref.DecimalsIn - 1
                End If

                If ZLabFmt.EndsWith(StringTable2.GetText(29083)) Then
                    ZLabFmt = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.Decimals, 20, True) & StringTable2.GetText(29083)
                Else
                    ZLabFmt = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.Decimals, 20, True)
                End If

                ' The arrays are resized to the recounted MajorCount, which can differ from the
                ' count found in the first pass.
                ReDim Axis.Ref.RefLab(Axis.Ref.MajorCount)
                ReDim Axis.Ref.RefValue(Axis.Ref.MajorCount)

                For i = 1 To Axis.Ref.MajorCount
                    Axis.Ref.RefValue(i) = Meta.X(i)
                    If LabScale = 0 Then
                        Axis.Ref.RefLab(i) = PlotCalculations.FormatLabel(Axis.Ref.RefValue(i), ZLabFmt)
                    Else
                        Axis.Ref.RefLab(i) = PlotCalculations.FormatLabel((Axis.Ref.RefValue(i) / LabScale) * 100, ZLabFmt)
                    End If
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Fills MinorValue(1..NumMinorValues) with LogBaseId minors between each pair of major
    ''' references. RefValue holds exponents, so each pair is converted to real values with base
    ''' LogBaseId + 2. The minors are spaced evenly between those values and rounded by
    ''' MathHelper.RoundToBase. Example: LogBaseId 8 gives base 10 and 8 minors; majors 0 and 1
    ''' become 1 and 10, the spacing is 9 / 9 = 1, and the minors are 2 to 9. Nothing is done with
    ''' fewer than two majors.
    ''' </summary>
    Public Sub ComputeLogMinorTicks(ByRef Axis As ChartStructures.AxisParmsType)

        Dim j As Integer
        Dim Lx As Integer
        Dim TickValue As Double
        Dim SMinor As Double
        Dim L1T As Double
        Dim L1 As Double
        Dim XZ As Double
        Dim Space As Object

        ' MinorCount is overwritten by LogBaseId, regardless of what the caller set.
        Axis.Ref.MinorCount = Axis.LogBaseId
        If Axis.Ref.MajorCount >= 2 Then
            TickValue = Axis.LogBaseId + 2
            L1 = TickValue ^ (Axis.Ref.RefValue(1))
            L1T = TickValue ^ (Axis.Ref.RefValue(1))
            ' MinorValue grows in blocks of 100, and the final ReDim Preserve trims it to the
            ' count actually used.
            Space = 100 'Size of VLog arrays
            ReDim Axis.Ref.MinorValue(CInt(Space))
            Axis.Ref.NumMinorValues = 0

            SMinor = 1.7E+308

            For Lx = 2 To Axis.Ref.MajorCount
                ' L1 and L1T slide along the majors: L1 is the lower end of the current gap and
                ' L1T the upper end.
                L1 = L1T
                L1T = TickValue ^ (Axis.Ref.RefValue(Lx))
                XZ = (L1T - L1) / (Axis.Ref.MinorCount + 1)
                If XZ < SMinor Then
                    If XZ > 0 Then
                        SMinor = XZ
                    End If
                End If

                For j = 1 To Axis.Ref.MinorCount
                    Axis.Ref.NumMinorValues = Axis.Ref.NumMinorValues + 1

                    If Axis.Ref.NumMinorValues > Space Then
                        Space = Space + 100
                        ReDim Preserve Axis.Ref.MinorValue(CInt(Space))
                    End If
                    ' Minors are spaced linearly in real values, not in exponents. Between 10 and
                    ' 100 with base 10 they fall at 20, 30, ..., 90.
                    Axis.Ref.MinorValue(CInt(Axis.Ref.NumMinorValues)) = MathHelper.RoundToBase(L1 + ((j) * XZ), TickValue)
                Next
            Next

            ReDim Preserve Axis.Ref.MinorValue(CInt(Axis.Ref.NumMinorValues))

        End If 'Axis.Ref.MajorCount >= 2
    End Sub

    ''' <summary>
    ''' Puts Ref.MinorCount evenly spaced minors in each gap between major references. When
    ''' ExtendMinorTicks is set, it continues them past the outer majors at the smallest positive
    ''' spacing while they stay strictly inside Minimum..Maximum. Example: majors 0, 10 and 20 with
    ''' one minor give 5 and 15. With Minimum -3 and Maximum 27, the extension adds 25 and nothing
    ''' below 0. Extended values are appended after the in-gap ones, so the array is not sorted.
    ''' </summary>
    Public Sub ComputeLinearMinorTicks(ByRef Axis As ChartStructures.AxisParmsType)

        Dim j As Integer
        Dim Lx As Integer
        Dim SMinor As Double
        Dim L1T As Double
        Dim L1 As Double

        Dim XZ As Double
        Dim Space As Object

        Dim TrueLow As Double, TrueHigh As Double

        If Axis.Ref.MajorCount >= 2 Then
            L1 = Axis.Ref.RefValue(1)
            L1T = Axis.Ref.RefValue(1)
            Space = 100 'Size of Linear arrays
            ReDim Axis.Ref.MinorValue(CInt(Space))
            Axis.Ref.NumMinorValues = 0

            SMinor = 1.7E+308

            For Lx = 2 To Axis.Ref.MajorCount
                L1 = L1T
                L1T = Axis.Ref.RefValue(Lx)
                ' XZ divides the gap into MinorCount + 1 parts, so a gap of 10 with 4 minors gives
                ' steps of 2.
                XZ = (L1T - L1) / (Axis.Ref.MinorCount + 1)
                ' SMinor keeps the smallest positive step over all gaps. Gaps that are zero or
                ' negative never set it.
                If XZ < SMinor Then
                    If XZ > 0 Then
                        SMinor = XZ
                    End If
                End If

                For j = 1 To Axis.Ref.MinorCount
                    Axis.Ref.NumMinorValues = Axis.Ref.NumMinorValues + 1

                    If Axis.Ref.NumMinorValues > Space Then
                        Space = Space + 100
                        ReDim Preserve Axis.Ref.MinorValue(CInt(Space))
                    End If
                    Axis.Ref.MinorValue(CInt(Axis.Ref.NumMinorValues)) = L1 + ((j) * XZ)
                Next
            Next

            If Axis.Ref.ExtendMinorTicks <> 0 And Axis.Ref.NumMinorValues > 0 Then
                ' The extension starts from the outermost existing value, major or minor, so it
                ' continues the current pattern.
                TrueLow = Axis.Ref.RefValue(1)
                TrueHigh = Axis.Ref.RefValue(Axis.Ref.MajorCount)

                For Lx = 1 To CInt(Axis.Ref.NumMinorValues)
                    If Axis.Ref.MinorValue(Lx) < TrueLow Then
                        TrueLow = Axis.Ref.MinorValue(Lx)
                    End If
                    If Axis.Ref.MinorValue(Lx) > TrueHigh Then
                        TrueHigh = Axis.Ref.MinorValue(Lx)
                    End If
                Next

                ' If SMinor is still 1.7E+308, no gap was positive and no extension is made.
                If (SMinor <> 1.7E+308) Then
                    For Lx = 2 To 1000
                        TrueHigh = TrueHigh + SMinor
                        ' The comparison is strict, so a minor landing exactly on Maximum is not
                        ' added. Each direction adds at most 999 values.
                        If TrueHigh < Axis.Ref.Maximum Then

                            Axis.Ref.NumMinorValues = Axis.Ref.NumMinorValues + 1
                            If Axis.Ref.NumMinorValues > Space Then
                                Space = Space + 100
                                ReDim Preserve Axis.Ref.MinorValue(CInt(Space))
                            End If
                            Axis.Ref.MinorValue(CInt(Axis.Ref.NumMinorValues)) = TrueHigh
                        Else
                            Exit For
                        End If
                    Next

                    For Lx = 2 To 1000
                        TrueLow = TrueLow - SMinor
                        If TrueLow > Axis.Ref.Minimum Then
                            Axis.Ref.NumMinorValues = Axis.Ref.NumMinorValues + 1

                            If Axis.Ref.NumMinorValues > Space Then
                                Space = Space + 100
                                ReDim Preserve Axis.Ref.MinorValue(CInt(Space))
                            End If
                            Axis.Ref.MinorValue(CInt(Axis.Ref.NumMinorValues)) = TrueLow
                        Else
                            Exit For
                        End If
                    Next

                End If

            End If
            ' This trim also runs when no extension happened, so MinorValue always ends with upper
            ' bound NumMinorValues.
            ReDim Preserve Axis.Ref.MinorValue(CInt(Axis.Ref.NumMinorValues))

        End If 'Axis.Ref.MajorCount >= 2
    End Sub

    ''' <summary>
    ''' Copies the NMinor preset minors XMinor(1..NMinor) into MinorValue, skipping any value below
    ''' a given MinPlot or above a given MaxPlot. MinorCount and NumMinorValues are set to the
    ''' number kept. Example: XMinor 1, 2 and 3 with MaxPlot 2.5 keep 1 and 2.
    ''' </summary>
    Public Sub FilterMinorTicks(ByRef Axis As ChartStructures.AxisParmsType)

        Axis.Ref.MinorCount = Axis.Ref.NMinor

        ' MinorValue is sized for every preset before filtering and trimmed to the kept count at
        ' the end.
        ReDim Axis.Ref.MinorValue(Axis.Ref.MinorCount)

        Dim Lx As Integer
        Dim lt As Boolean
        Dim LxX As Integer
        LxX = 0

        If Axis.Ref.MinorCount > 0 Then
            For Lx = 1 To Axis.Ref.MinorCount
                lt = True
                If Axis.Ref.MinPlot <> -1.7E+308 Then
                    If Axis.Ref.XMinor(Lx) < Axis.Ref.MinPlot Then
                        lt = False
                    End If
                End If
                If Axis.Ref.MaxPlot <> -1.7E+308 Then
                    If Axis.Ref.XMinor(Lx) > Axis.Ref.MaxPlot Then
                        lt = False
                    End If
                End If

                If lt Then
                    LxX = LxX + 1
                    Axis.Ref.MinorValue(LxX) = Axis.Ref.XMinor(Lx)
                End If
            Next

            ' When every preset is filtered out, both counts become 0 and MinorValue is trimmed to
            ' index 0 only.
            If LxX > 0 Then
                Axis.Ref.MinorCount = LxX
                Axis.Ref.NumMinorValues = LxX
            Else
                Axis.Ref.MinorCount = 0
                Axis.Ref.NumMinorValues = 0
            End If
        Else
            Axis.Ref.NumMinorValues = 0
        End If

        ReDim Preserve Axis.Ref.MinorValue(CInt(Axis.Ref.NumMinorValues))

    End Sub

    ''' <summary>
    ''' Uses the preset majors XMajor(1..NMajor) as references. Minimum and Maximum start from the
    ''' plot limits when given, otherwise from DataMinNice and DataMaxNice. Majors outside given
    ''' plot limits are dropped, and if none remain the two ends Minimum and Maximum are used
    ''' instead. Afterwards, a limit that was not given is widened to take in the first or last kept
    ''' reference.
    ''' </summary>
    Public Sub ComputeDataRefs(ByVal LabScale As Double, ByRef Axis As ChartStructures.AxisParmsType, ByVal ZLabFmt As String)

        Dim XMinor As Double
        Dim Lx As Integer
        Dim Lx1 As Integer
        Dim Temp As Boolean

        If Axis.Ref.MinPlot = -1.7E+308 Then
            If Axis.Ref.MaxPlot = -1.7E+308 Then
                Axis.Ref.Minimum = Axis.Ref.DataMinNice
                Axis.Ref.Maximum = Axis.Ref.DataMaxNice
            Else
                Axis.Ref.Minimum = Axis.Ref.DataMinNice
                Axis.Ref.Maximum = Axis.Ref.MaxPlot
            End If
        Else
            If Axis.Ref.MaxPlot = -1.7E+308 Then
                Axis.Ref.Minimum = Axis.Ref.MinPlot
                Axis.Ref.Maximum = Axis.Ref.DataMaxNice
            Else
                Axis.Ref.Minimum = Axis.Ref.MinPlot
                Axis.Ref.Maximum = Axis.Ref.MaxPlot
            End If
        End If
        ' MajorCount is reset from NMajor on every call, so results from earlier calls do not
        ' carry over.
        Axis.Ref.MajorCount = Axis.Ref.NMajor
        Axis.Ref.NumRefs = Axis.Ref.NMajor

        ReDim Axis.Ref.RefValue(Axis.Ref.MajorCount)
        ReDim Axis.Ref.RefLab(Axis.Ref.MajorCount)

        Lx1 = 0

        ' With NMajor 0 the arrays stay sized 0 and nothing further changes.
        If Axis.Ref.MajorCount > 0 Then
            For Lx = 1 To Axis.Ref.MajorCount
                XMinor = Axis.Ref.XMajor(Lx)
                Temp = True
                If Axis.Ref.MinPlot <> -1.7E+308 Then
                    If XMinor < Axis.Ref.MinPlot Then
                        Temp = False
                    End If
                End If
                If Axis.Ref.MaxPlot <> -1.7E+308 Then
                    If XMinor > Axis.Ref.MaxPlot Then
                        Temp = False
                    End If
                End If

                If Temp Then
                    'We can include the value
                    Lx1 = Lx1 + 1
                    Axis.Ref.RefValue(Lx1) = XMinor
                End If
            Next

            If Lx1 > 0 Then
                Axis.Ref.MajorCount = Lx1
            Else
                Axis.Ref.MajorCount = 2
                Axis.Ref.NumRefs = 2
                ReDim Axis.Ref.RefValue(Axis.Ref.MajorCount)
                ReDim Axis.Ref.RefLab(Axis.Ref.MajorCount)
                Axis.Ref.RefValue(1) = Axis.Ref.Minimum
                Axis.Ref.RefValue(2) = Axis.Ref.Maximum
            End If

            ' Decimals are computed from the kept references (or the two fallback ends), following
            ' the same DecimalsIn rule as the other reference routines.
            If Axis.Ref.DecimalsIn = 0 Then
                Axis.Ref.Decimals = ComputeDecimals(Axis.Ref.MajorType, Axis.Ref.MajorCount, Axis.Ref.RefValue)
            Else
                Axis.Ref.Decimals = Axis.Ref.DecimalsIn - 1
            End If

            If ZLabFmt.EndsWith(StringTable2.GetText(29083)) Then
                ZLabFmt = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.Decimals, 20, True) & StringTable2.GetText(29083)
            Else
                ZLabFmt = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.Decimals, 20, True)
            End If

            Axis.Ref.NumRefs = Axis.Ref.MajorCount

            For Lx = 1 To Lx1
                If LabScale = 0 Then
                    Axis.Ref.RefLab(Lx) = PlotCalculations.FormatLabel(Axis.Ref.RefValue(Lx), ZLabFmt)
                Else
                    Axis.Ref.RefLab(Lx) = PlotCalculations.FormatLabel((Axis.Ref.RefValue(Lx) / LabScale) * 100, ZLabFmt)
                End If
            Next

            ' Example: with DataMinNice 10, a first reference of 5 and no MinPlot, Minimum is
            ' lowered to 5.
            If Axis.Ref.MinPlot = -1.7E+308 Then
                If Axis.Ref.RefValue(1) < Axis.Ref.DataMinNice Then
                    Axis.Ref.Minimum = Axis.Ref.RefValue(1)
                End If
            End If

            If Axis.Ref.MaxPlot = -1.7E+308 Then
                If Axis.Ref.RefValue(Lx1) > Axis.Ref.DataMaxNice Then
                    Axis.Ref.Maximum = Axis.Ref.RefValue(Lx1)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prepares an axis before layout. It copies the input counts, sets Ref.Type from Scale, and
    ''' parses the stored limit and line strings with CodeParser.NumberTest and GetLineNumber. For
    ''' MajorType 1 and 2, which LayoutAxisLabels sends to ComputeFixedRefs and ComputeStepRefs, it
    ''' also parses the reference points. Every other MajorType gets -1.7E+308 in both reference
    ''' points, which those routines treat as absent.
    ''' </summary>
    Public Sub InitAxis(ByVal Axis1 As Integer, ByRef Axis As ChartStructures.AxisParmsType)
        Axis.WhichAxis = Axis1
        'Axes Control parameters
        Axis.Ref.MajorCount = Axis.Ref.MajorCountIn
        Axis.Ref.MinorCount = Axis.Ref.MinorCountIn

        ' LayoutAxisLabels computes references only for Ref.Type 0. Scale 0 gets Type 1 here and
        ' is therefore skipped there.
        Select Case Axis.Scale
            Case 0
                Axis.Ref.Type = 1
            Case Else
                Axis.Ref.Type = 0
        End Select

        ' MaxPlot and MinPlot are parsed from their text forms on every call, so an edited MaxHold
        ' or MinHold takes effect here.
        CodeParser.NumberTest(Axis.Ref.MaxHold, Axis.Ref.MaxPlot)
        Axis.Ref.MaxLine = GetLineNumber(Axis.Ref.MaxLineStr)
        CodeParser.NumberTest(Axis.Ref.MinHold, Axis.Ref.MinPlot)
        Axis.Ref.MinLine = GetLineNumber(Axis.Ref.MinLineStr)

        Select Case Axis.Ref.MajorType
            Case 1, 2
                CodeParser.NumberTest(Axis.Ref.MaxRefPtStr, Axis.Ref.MaxRefPt)
                CodeParser.NumberTest(Axis.Ref.MinRefPtStr, Axis.Ref.MinRefPt)
            Case Else
                Axis.Ref.MaxRefPt = -1.7E+308
                Axis.Ref.MinRefPt = -1.7E+308
        End Select

    End Sub

    ''' <summary>
    ''' Computes references, labels, label size and minor ticks for an axis. For Scale 0 and 1 with
    ''' Ref.Type 0, it builds a format from the range and ZLabFmt and dispatches on MajorType to a
    ''' Compute*Refs routine, with DivForScale as the label scale. It then picks a minor count and
    ''' measures each label. Minor ticks are computed whatever Type is. Scale 2 labels whole
    ''' exponents from Minimum to Maximum and uses ComputeLogMinorTicks. Length is ByVal and only
    ''' serves as a local format string.
    ''' </summary>
    Public Sub LayoutAxisLabels(ByVal ZLabFmt As String, ByVal DivForScale As Double, ByRef Axis As ChartStructures.AxisParmsType, ByVal Length As String, ByRef g As Graphics)

        Dim TextWidth As Single
        Dim TextHeight As Single
        Dim LX As Integer

        Select Case Axis.Scale

            Case 0, 1

                If Axis.Ref.Type = 0 Then
                    ' The format width comes from the axis range, and ZLabFmt is appended so a
                    ' trailing suffix reaches the reference routines.
                    Length = PlotCalculations.BuildNumberFormat(Axis.Ref.Maximum - Axis.Ref.Minimum, Axis.Ref.DecimalsIn, -1) & ZLabFmt

                    Select Case Axis.Ref.MajorType
                        Case 0
                            ComputeLinearRefs(DivForScale, Axis, Length)
                        Case 1
                            ComputeFixedRefs(DivForScale, Axis, Length)
                        Case 2
                            ComputeStepRefs(DivForScale, Axis, Length)
                        Case 3
                            ComputeDataRefs(DivForScale, Axis, Length)
                    End Select

                    ' MinorType 0 sets the minor count from the major count: 2 majors get 9, 3 get
                    ' 5, 4 to 7 get 4, 8 get 2 and all others 1. For example, majors 0, 25, 50, 75
                    ' and 100 get 4 minors, 5 apart. Other MinorType values keep the MinorCount
                    ' already set.
                    Select Case Axis.Ref.MinorType
                        Case 0
                            Select Case Axis.Ref.MajorCount
                                Case 2
                                    Axis.Ref.MinorCount = 9
                                Case 3
                                    Axis.Ref.MinorCount = 5
                                Case 4, 5, 6, 7
                                    Axis.Ref.MinorCount = 4
                                Case 8
                                    Axis.Ref.MinorCount = 2
                                Case Else
                                    Axis.Ref.MinorCount = 1
                            End Select
                        Case 1
                        Case 2
                        Case 3
                    End Select ' Axis.Ref.MinorType

                    Axis.Ref.LabHeight = 0
                    Axis.Ref.LabWidth = 0
                    ' LabWidth and LabHeight end as the largest measured width and height.
                    ' Axis.Ref.Label is used as scratch, so its Text is left holding the last
                    ' label.
                    For LX = 1 To Axis.Ref.MajorCount
                        Axis.Ref.Label.Text = Axis.Ref.RefLab(LX)
                        TextMeasurer.MeasureText(Axis.Ref.Label, TextWidth, TextHeight, g)
                        If Axis.Ref.LabWidth < TextWidth Then
                            Axis.Ref.LabWidth = TextWidth
                        End If
                        If Axis.Ref.LabHeight < TextHeight Then
                            Axis.Ref.LabHeight = TextHeight
                        End If
                    Next
                End If

                ' MinorType 0 and 1 place minors between majors, and 3 filters the preset XMinor
                ' values. MinorType 2 or any other value leaves MinorValue as it was.
                Select Case Axis.Ref.MinorType
                    Case 0, 1
                        ComputeLinearMinorTicks(Axis)
                    Case 2

                    Case 3
                        FilterMinorTicks(Axis)
                    Case Else
                End Select

            Case 2

                Dim Label As String
                Dim NumLab As Integer
                Dim MaxLabWidth As Single
                Dim Ly1 As Single
                Dim sb As Double
                Dim f As Double

                MaxLabWidth = 0
                If Axis.Ref.Type = 0 Then
                    ' There is one major per whole exponent: Minimum 0 and Maximum 3 give four
                    ' majors, 0 to 3. The exponents are counted back from Maximum, so the last one
                    ' is exactly Maximum.
                    Axis.Ref.MajorCount = CInt(Axis.Ref.Maximum - Axis.Ref.Minimum + 1)
                    Axis.Ref.NumRefs = Axis.Ref.MajorCount
                    ReDim Axis.Ref.RefLab(Axis.Ref.MajorCount)
                    ReDim Axis.Ref.RefValue(Axis.Ref.MajorCount)

                    sb = Axis.LogBaseId + 2
                    For LX = 1 To Axis.Ref.MajorCount
                        If LX = Axis.Ref.MajorCount Then
                            NumLab = CInt(Axis.Ref.Maximum)
                        Else
                            NumLab = CInt(Axis.Ref.Maximum - (Axis.Ref.MajorCount - LX))
                        End If

                        Axis.Ref.RefValue(LX) = NumLab

                        ' LogFormat 0 writes the power itself, so base 10 with exponent 2 gives
                        ' 100; from exponent 300 a table string is used instead. Any other
                        ' LogFormat writes the base, table string 180183 and the exponent.
                        If Axis.LogFormat = 0 Then
                            If NumLab < 300 Then
                                Label = Trim(CStr(sb ^ NumLab))
                            Else
                                Label = StringTable2.GetText(532546)
                            End If
                        Else
                            Axis.Ref.Label.Text = NumLab.ToString()
                            ' The exponent is measured at half font size before the size is
                            ' restored, and the restored size passes through CInt.
                            Ly1 = Axis.Ref.Label.Font.Size
                            Axis.Ref.Label.Font.Size = CInt(Axis.Ref.Label.Font.Size * 0.5)
                            TextMeasurer.MeasureText(Axis.Ref.Label, TextWidth, TextHeight, g)
                            Axis.Ref.Label.Font.Size = CInt(Ly1)
                            If MaxLabWidth < TextWidth Then
                                MaxLabWidth = TextWidth
                            End If
                            Label = sb.ToString() & StringTable2.GetText(180183) & NumLab.ToString()
                        End If

                        Axis.Ref.RefLab(LX) = Label

                    Next

                End If
                Axis.Ref.LabHeight = 0
                Axis.Ref.LabWidth = 0
                If Axis.LogFormat = 0 Then
                    For LX = 1 To Axis.Ref.MajorCount
                        Axis.Ref.Label.Text = Axis.Ref.RefLab(LX)
                        TextMeasurer.MeasureText(Axis.Ref.Label, TextWidth, TextHeight, g)
                        If Axis.Ref.LabWidth < TextWidth Then
                            Axis.Ref.LabWidth = TextWidth
                        End If
                        If Axis.Ref.LabHeight < TextHeight Then
                            Axis.Ref.LabHeight = TextHeight
                        End If
                    Next
                Else
                    ' For the base-and-exponent form, the width is the width of the base plus the
                    ' widest half-size exponent, and the height is that of the base.
                    f = Axis.LogBaseId + 2
                    Axis.Ref.Label.Text = f.ToString()
                    TextMeasurer.MeasureText(Axis.Ref.Label, TextWidth, TextHeight, g)
                    Axis.Ref.LabWidth = TextWidth + MaxLabWidth
                    Axis.Ref.LabHeight = TextHeight
                End If

                ' The log minor ticks always run for Scale 2, even when Type is not 0 and the
                ' majors were set elsewhere.
                ComputeLogMinorTicks(Axis)

        End Select
    End Sub

    ''' <summary>
    ''' Follows the same steps as LayoutAxisLabels, with two differences. The linear label format is
    ''' built from the range alone with no suffix appended. The Compute*Refs routines receive a
    ''' label scale of 0, so labels show raw values rather than percentages.
    ''' </summary>
    Public Sub LayoutAxisLabelsAtZero(ByRef Axis As ChartStructures.AxisParmsType, ByVal Length As String, ByRef g As Graphics)

        Dim TextWidth As Single
        Dim TextHeight As Single
        Dim LX As Integer

        Select Case Axis.Scale

            Case 0, 1

                If Axis.Ref.Type = 0 Then
                    ' Unlike LayoutAxisLabels, no ZLabFmt is appended, so the reference routines
                    ' never see the table-string suffix.
                    Length = PlotCalculations.BuildNumberFormat(Axis.Ref.Maximum - Axis.Ref.Minimum, Axis.Ref.DecimalsIn, -1)

                    Select Case Axis.Ref.MajorType
                        Case 0
                            ComputeLinearRefs(0, Axis, Length)
                        Case 1
                            ComputeFixedRefs(0, Axis, Length)
                        Case 2
                            ComputeStepRefs(0, Axis, Length)
                        Case 3
                            ComputeDataRefs(0, Axis, Length)
                    End Select

                    Select Case Axis.Ref.MinorType
                        Case 0
                            Select Case Axis.Ref.MajorCount
                                Case 2
                                    Axis.Ref.MinorCount = 9
                                Case 3
                                    Axis.Ref.MinorCount = 5
                                Case 4, 5, 6, 7
                                    Axis.Ref.MinorCount = 4
                                Case 8
                                    Axis.Ref.MinorCount = 2
                                Case Else
                                    Axis.Ref.MinorCount = 1
                            End Select
                        Case 1
                        Case 2
                        Case 3
                    End Select ' Axis.Ref.MinorType

                    Axis.Ref.LabHeight = 0
                    Axis.Ref.LabWidth = 0
                    For LX = 1 To Axis.Ref.MajorCount
                        Axis.Ref.Label.Text = Axis.Ref.RefLab(LX)
                        TextMeasurer.MeasureText(Axis.Ref.Label, TextWidth, TextHeight, g)
                        If Axis.Ref.LabWidth < TextWidth Then
                            Axis.Ref.LabWidth = TextWidth
                        End If
                        If Axis.Ref.LabHeight < TextHeight Then
                            Axis.Ref.LabHeight = TextHeight
                        End If
                    Next
                End If

                Select Case Axis.Ref.MinorType
                    Case 0, 1
                        ComputeLinearMinorTicks(Axis)
                    Case 2

                    Case 3
                        FilterMinorTicks(Axis)
                    Case Else
                End Select

            Case 2

                Dim Label As String
                Dim NumLab As Integer
                Dim MaxLabWidth As Single
                Dim Ly1 As Single
                Dim sb As Double
                Dim f As Double

                MaxLabWidth = 0
                If Axis.Ref.Type = 0 Then
                    Axis.Ref.MajorCount = CInt(Axis.Ref.Maximum - Axis.Ref.Minimum + 1)
                    Axis.Ref.NumRefs = Axis.Ref.MajorCount
                    ReDim Axis.Ref.RefLab(Axis.Ref.MajorCount)
                    ReDim Axis.Ref.RefValue(Axis.Ref.MajorCount)

                    sb = Axis.LogBaseId + 2
                    For LX = 1 To Axis.Ref.MajorCount
                        If LX = Axis.Ref.MajorCount Then
                            NumLab = CInt(Axis.Ref.Maximum)
                        Else
                            NumLab = CInt(Axis.Ref.Maximum - (Axis.Ref.MajorCount - LX))
                        End If

                        Axis.Ref.RefValue(LX) = NumLab

                        If Axis.LogFormat = 0 Then
                            If NumLab < 300 Then
                                Label = Trim(CStr(sb ^ NumLab))
                            Else
                                Label = StringTable2.GetText(532546)
                            End If
                        Else
                            Axis.Ref.Label.Text = NumLab.ToString()
                            Ly1 = Axis.Ref.Label.Font.Size
                            Axis.Ref.Label.Font.Size = CInt(Axis.Ref.Label.Font.Size * 0.5)
                            TextMeasurer.MeasureText(Axis.Ref.Label, TextWidth, TextHeight, g)
                            Axis.Ref.Label.Font.Size = CInt(Ly1)
                            If MaxLabWidth < TextWidth Then
                                MaxLabWidth = TextWidth
                            End If
                            Label = sb.ToString() & StringTable2.GetText(180183) & NumLab.ToString()
                        End If

                        Axis.Ref.RefLab(LX) = Label

                    Next

                End If
                Axis.Ref.LabHeight = 0
                Axis.Ref.LabWidth = 0
                If Axis.LogFormat = 0 Then
                    For LX = 1 To Axis.Ref.MajorCount
                        Axis.Ref.Label.Text = Axis.Ref.RefLab(LX)
                        TextMeasurer.MeasureText(Axis.Ref.Label, TextWidth, TextHeight, g)
                        If Axis.Ref.LabWidth < TextWidth Then
                            Axis.Ref.LabWidth = TextWidth
                        End If
                        If Axis.Ref.LabHeight < TextHeight Then
                            Axis.Ref.LabHeight = TextHeight
                        End If
                    Next
                Else
                    f = Axis.LogBaseId + 2
                    Axis.Ref.Label.Text = f.ToString()
                    TextMeasurer.MeasureText(Axis.Ref.Label, TextWidth, TextHeight, g)
                    Axis.Ref.LabWidth = TextWidth + MaxLabWidth
                    Axis.Ref.LabHeight = TextHeight
                End If

                ComputeLogMinorTicks(Axis)

        End Select
    End Sub

    ''' <summary>
    ''' Writes MajorCount labels into RefLab(1..MajorCount) for an axis with Ref.Type 1. With
    ''' LogFormat 0, values run evenly from Minimum to Maximum and are formatted with RefUse.Fmt, or
    ''' with a format built from DecimalsIn and Characters when Fmt is empty. For example, Minimum
    ''' 0, Maximum 100 and five majors give 0, 25, 50, 75 and 100. Other LogFormat values label
    ''' whole exponents counted back from Maximum. RefValue is resized but not filled.
    ''' </summary>
    Public Sub LayoutSubAxisLabels(ByRef Axis As ChartStructures.AxisParmsType, ByRef RefUse As ChartStructures.AXSubsType)
        'This is the routine used only with preset labs
        Dim JL As String
        Dim YL As Integer
        Dim ZTemp As String
        Dim ZCheckNum As Integer
        Dim ZValue As Double
        Dim LogValue As Integer

        If Axis.Ref.Type = 1 Then
            ZCheckNum = Axis.Ref.MajorCount - 1
            Axis.Ref.Label.Text = ""

            If Len(RefUse.Fmt) > 0 Then
                JL = RefUse.Fmt
            Else
                JL = PlotCalculations.BuildNumberFormatFromDigits(Axis.Ref.DecimalsIn, Axis.Ref.Characters, True)
            End If

            ' NumRefs equals MajorCount, and labels are stored at YL + 1, so the 0-based loop
            ' fills indexes 1 through MajorCount.
            Axis.Ref.NumRefs = ZCheckNum + 1
            ReDim Axis.Ref.RefLab(Axis.Ref.NumRefs)
            ReDim Axis.Ref.RefValue(Axis.Ref.NumRefs)

            For YL = 0 To ZCheckNum
                If Axis.LogFormat = 0 Then
                    If YL = 0 Then
                        ZValue = Axis.Ref.Minimum
                    ElseIf YL = ZCheckNum Then
                        ZValue = Axis.Ref.Maximum
                    Else
                        ZValue = Axis.Ref.Minimum + (Axis.Ref.Maximum -
                                 Axis.Ref.Minimum) * YL / ZCheckNum
                    End If
                    ' A nonzero ReportSettings.ReduceRes prints negative values without their
                    ' sign.
                    If ReportSettings.ReduceRes <> 0 Then
                        ZValue = Abs(ZValue)
                    End If
                    ZTemp = Format(ZValue, JL)
                Else
                    If YL = ZCheckNum Then
                        LogValue = CInt(Axis.Ref.Maximum)
                    Else
                        LogValue = CInt(Axis.Ref.Maximum - (ZCheckNum - YL))
                    End If
                    If Axis.LogFormat = 0 Then
                        If LogValue < 300 Then
                            ZTemp = Trim(CStr(10 ^ LogValue))
                        Else
                            ZTemp = StringTable2.GetText(532546)
                        End If
                    Else
                        ' These labels consist of table string 20309 followed by the exponent.
                        ZTemp = StringTable2.GetText(20309) & Trim(CStr(LogValue))
                    End If
                End If
                Axis.Ref.Label.Text = ZTemp

                Axis.Ref.RefLab(YL + 1) = ZTemp

            Next

            ZTemp = ""

            JL = ""
        End If

    End Sub

    ''' <summary>
    ''' Returns one representative ARGB value for a fill: the solid color for BrushType 1, a color
    ''' near the middle of the gradient stops for BrushType 2, and black otherwise. Gradient.N from
    ''' 1 to 8 maps to indexes 1, 1, 2, 2, 3, 3, 4, 4. Above 8 it uses CInt(N / 2), which rounds
    ''' halves to even, so N 9 gives 4 and N 11 gives 6. GetFillColor repeats these rules and has to
    ''' stay in step.
    ''' </summary>
    Public Function GetFillArgb(ByRef FillBack As ChartStructures.FillStructure) As Integer
        Select Case FillBack.BrushType
            Case 1
                GetFillArgb = FillBack.SolidColor.ToArgb()
            Case 2
                Dim Bump As Integer
                Select Case FillBack.Gradient.N
                    Case 1, 2
                        Bump = 1
                    Case 3, 4
                        Bump = 2
                    Case 5, 6
                        Bump = 3
                    Case 7, 8
                        Bump = 4
                    Case Else
                        Bump = CInt(FillBack.Gradient.N / 2)
                End Select
                GetFillArgb = FillBack.Gradient.Color(Bump).ToArgb()
            Case Else
                GetFillArgb = Color.Black.ToArgb()
        End Select
    End Function

    ''' <summary>
    ''' This is the Color form of GetFillArgb and uses the same gradient index rules.
    ''' </summary>
    Public Function GetFillColor(ByRef FillBack As ChartStructures.FillStructure) As Color
        Select Case FillBack.BrushType
            Case 1
                GetFillColor = FillBack.SolidColor
            Case 2
                Dim Bump As Integer
                Select Case FillBack.Gradient.N
                    Case 1, 2
                        Bump = 1
                    Case 3, 4
                        Bump = 2
                    Case 5, 6
                        Bump = 3
                    Case 7, 8
                        Bump = 4
                    Case Else
                        Bump = CInt(FillBack.Gradient.N / 2)
                End Select
                GetFillColor = FillBack.Gradient.Color(Bump)
            Case Else
                GetFillColor = Color.Black
        End Select

    End Function

    ''' <summary>
    ''' Draws a line from (X1, Y1) to (X2, Y2) with a pen built from the fill. A clone of FillBack
    ''' gets the segment's bounding box and IsColorBar set to False. ChartHelpers.CreateFillBrush
    ''' then builds the brush from the clone with Hth. The pen is at least 1 wide.
    ''' </summary>
    Public Sub DrawFillBar(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal Width As Integer, ByVal Hth As Integer, ByVal FillBack As ChartStructures.FillStructure, ByRef g As Graphics)

        Dim FillLine As ChartStructures.FillStructure
        Dim Temp As Single
        Dim Temp2 As Single
        Dim MaxX As Integer
        Dim MaxY As Integer
        Dim MinX As Integer
        Dim MinY As Integer
        Dim TempBrush As Brush
        Dim TempPen As Pen

        Dim obj2 As Object
        obj2 = FillBack.Clone()
        FillLine = CType(obj2, ChartStructures.FillStructure)
        FillLine.IsColorBar = False

        MaxX = MathHelper.Larger(X1, X2)
        MaxY = MathHelper.Larger(Y1, Y2)

        MinX = MathHelper.MinValue(X1, X2)
        MinY = MathHelper.MinValue(Y1, Y2)
        Temp = Abs(MaxY - MinY)
        Temp2 = Abs(MaxX - MinX)

        ' The bounds are at least 1 by 1, so a horizontal or vertical segment still gives the
        ' brush an area to fill.
        FillLine.Bounds.Height = MathHelper.Larger(Temp, 1.0F)
        FillLine.Bounds.Width = MathHelper.Larger(Temp2, 1.0F)
        FillLine.Bounds.X = MinX
        FillLine.Bounds.Y = MinY

        TempBrush = New SolidBrush(Color.Black)
        ChartHelpers.CreateFillBrush(Hth, 1, FillLine, TempBrush)
        TempPen = New Pen(TempBrush, CSng(MathHelper.Larger(Width, 1)))
        g.DrawLine(TempPen, X1, Y1, X2, Y2)
        TempPen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws one segment styled from a line group and its symbol group. Width is used as the line
    ''' type, and type 16 is drawn as type 2 with the endpoints as given. For other types, a
    ''' vertical segment is reordered so BY1 is the larger Y, and a horizontal one so BX1 is the
    ''' smaller X. The same segment therefore gets the same endpoint order whichever way it is
    ''' passed. A segment with any negative coordinate is not drawn.
    ''' </summary>
    Public Sub DrawGroupedLine(ByVal Width As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByRef GrpStruct As ChartStructures.LineGroupsStructure, ByRef KeyGrp As ChartStructures.SymbolGroupsStructure, ByRef g As Graphics)

        Dim LineType As Integer
        Dim TempLine As ChartStructures.LinePointsStructure

        Dim ThePen As Pen

        ThePen = New Pen(Color.Black, 1)

        Dim BX1 As Single
        Dim BX2 As Single
        Dim BY1 As Single
        Dim BY2 As Single

        Dim ZW As Single
        Dim ZH As Single

        ZW = Abs(X1 - X2)
        ZH = Abs(Y1 - Y2)

        BX1 = X1
        BX2 = X2
        BY1 = Y1
        BY2 = Y2

        LineType = Width

        Select Case LineType
            Case 16

                LineType = 2

            Case Else

                If X1 = X2 Then
                    If Y1 > Y2 Then
                        BY1 = Y1
                        BY2 = Y2
                    Else
                        BY1 = Y2
                        BY2 = Y1
                    End If
                ElseIf Y1 = Y2 Then
                    If X1 < X2 Then
                        BX1 = X1
                        BX2 = X2
                    Else
                        BX1 = X2
                        BX2 = X1
                    End If
                End If

        End Select

        ' The check runs on the reordered coordinates. LineRenderer.DrawStyledLine receives ThePen
        ' before g.DrawLine uses it, and the pen is disposed whether or not drawing happens.
        If BX1 >= 0 And BX2 >= 0 And BY1 >= 0 And BY2 >= 0 Then

            With TempLine
                .BX1 = BX1
                .BY1 = BY1
                .BX2 = BX2
                .BY2 = BY2
                .X1 = BX1
                .X2 = BX2
                .Y1 = BY1
                .Y2 = BY2
            End With

            LineRenderer.DrawStyledLine(LineType, LineRenderer.GetLineFormat(GrpStruct, KeyGrp), TempLine, ThePen)

            ' SmoothingMode stays AntiAlias on g after this call returns.
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.DrawLine(ThePen, BX1, BY1, BX2, BY2)

        End If

        ThePen.Dispose()

    End Sub

    ''' <summary>
    ''' Works like DrawGroupedLine without a symbol group. It applies the same type-16 remap,
    ''' endpoint ordering and negative-coordinate check, but takes the format from the one-argument
    ''' LineRenderer.GetLineFormat.
    ''' </summary>
    Public Sub DrawLineSegment(ByVal Width As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByRef GrpStruct As ChartStructures.LineGroupsStructure, ByRef g As Graphics)

        Dim LineType As Integer
        Dim TempLine As ChartStructures.LinePointsStructure
        Dim ThePen As New Pen(Color.Black, 1)
        Dim BX1, BX2, BY1, BY2 As Single
        Dim ZW As Single = Abs(X1 - X2)
        Dim ZH As Single = Abs(Y1 - Y2)

        BX1 = X1 : BX2 = X2 : BY1 = Y1 : BY2 = Y2
        LineType = Width
        Select Case LineType
            Case 16
                LineType = 2

            Case Else
                If X1 = X2 Then
                    If Y1 > Y2 Then
                        BY1 = Y1 : BY2 = Y2
                    Else
                        BY1 = Y2 : BY2 = Y1
                    End If
                ElseIf Y1 = Y2 Then
                    If X1 < X2 Then
                        BX1 = X1 : BX2 = X2
                    Else
                        BX1 = X2 : BX2 = X1
                    End If
                End If
        End Select

        If BX1 >= 0 And BX2 >= 0 And BY1 >= 0 And BY2 >= 0 Then
            With TempLine
                .BX1 = BX1 : .BY1 = BY1 : .BX2 = BX2 : .BY2 = BY2
                .X1 = BX1 : .X2 = BX2 : .Y1 = BY1 : .Y2 = BY2
            End With
            LineRenderer.DrawStyledLine(LineType, LineRenderer.GetLineFormat(GrpStruct), TempLine, ThePen)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.DrawLine(ThePen, BX1, BY1, BX2, BY2)
        End If

        ThePen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a segment lengthened at its ends by LineAdd. On a vertical segment, the lower end
    ''' (larger Y) moves down by AddToStart and the other end moves up by AddToEnd. On a horizontal
    ''' one, the left end moves left by AddToStart and the right end right by AddToEnd. Example:
    ''' (10, 50) to (10, 20) with AddToStart 3 and AddToEnd 2 draws from (10, 53) to (10, 18).
    ''' Sloped segments are not lengthened, and Width goes straight to DrawStyledLine without the
    ''' type-16 remap.
    ''' </summary>
    Public Sub DrawLineWithEndsAndSymbols(ByVal Width As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal GrpStruct As ChartStructures.LineGroupsStructure, ByVal LineAdd As ChartStructures.LineAddEndsType, ByVal KeyGrp As ChartStructures.SymbolGroupsStructure, ByRef g As Graphics)

        Dim TempLine As ChartStructures.LinePointsStructure
        Dim ThePen As Pen
        ThePen = New Pen(Color.Black, 1)

        Dim BX1 As Single
        Dim BX2 As Single
        Dim BY1 As Single
        Dim BY2 As Single

        Dim ZW As Single
        Dim ZH As Single

        ZW = Abs(X1 - X2)
        ZH = Abs(Y1 - Y2)
        BX1 = X1
        BX2 = X2
        BY1 = Y1
        BY2 = Y2

        If X1 = X2 Then
            If Y1 > Y2 Then
                BY1 = Y1 + LineAdd.AddToStart
                BY2 = Y2 - LineAdd.AddToEnd
            Else
                BY1 = Y2 + LineAdd.AddToStart
                BY2 = Y1 - LineAdd.AddToEnd
            End If
        ElseIf Y1 = Y2 Then
            If X1 < X2 Then
                BX1 = X1 - LineAdd.AddToStart
                BX2 = X2 + LineAdd.AddToEnd
            Else
                BX1 = X2 - LineAdd.AddToStart
                BX2 = X1 + LineAdd.AddToEnd
            End If
        End If

        ' The check runs after lengthening. An end at Y 1 with AddToEnd 2 becomes -1, and the
        ' whole segment is then not drawn.
        If BX1 >= 0 And BX2 >= 0 And BY1 >= 0 And BY2 >= 0 Then
            With TempLine
                .BX1 = BX1
                .BY1 = BY1
                .BX2 = BX2
                .BY2 = BY2
                .X1 = BX1
                .X2 = BX2
                .Y1 = BY1
                .Y2 = BY2
            End With

            LineRenderer.DrawStyledLine(Width, LineRenderer.GetLineFormat(GrpStruct, KeyGrp), TempLine, ThePen)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.DrawLine(ThePen, BX1, BY1, BX2, BY2)

        End If

        ThePen.Dispose()

    End Sub

    ''' <summary>
    ''' Works like DrawLineWithEndsAndSymbols, but the format comes from the line group alone.
    ''' </summary>
    Public Sub DrawLineWithEnds(ByVal Width As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal GrpStruct As ChartStructures.LineGroupsStructure, ByVal LineAdd As ChartStructures.LineAddEndsType, ByRef g As Graphics)

        Dim TempLine As ChartStructures.LinePointsStructure
        Dim ThePen As Pen
        ThePen = New Pen(Color.Black, 1)

        Dim BX1 As Single
        Dim BX2 As Single
        Dim BY1 As Single
        Dim BY2 As Single

        Dim ZW As Single
        Dim ZH As Single

        ZW = Abs(X1 - X2)
        ZH = Abs(Y1 - Y2)
        BX1 = X1
        BX2 = X2
        BY1 = Y1
        BY2 = Y2

        If X1 = X2 Then
            If Y1 > Y2 Then
                BY1 = Y1 + LineAdd.AddToStart
                BY2 = Y2 - LineAdd.AddToEnd
            Else
                BY1 = Y2 + LineAdd.AddToStart
                BY2 = Y1 - LineAdd.AddToEnd
            End If
        ElseIf Y1 = Y2 Then
            If X1 < X2 Then
                BX1 = X1 - LineAdd.AddToStart
                BX2 = X2 + LineAdd.AddToEnd
            Else
                BX1 = X2 - LineAdd.AddToStart
                BX2 = X1 + LineAdd.AddToEnd
            End If
        End If

        If BX1 >= 0 And BX2 >= 0 And BY1 >= 0 And BY2 >= 0 Then
            With TempLine
                .BX1 = BX1
                .BY1 = BY1
                .BX2 = BX2
                .BY2 = BY2
                .X1 = BX1
                .X2 = BX2
                .Y1 = BY1
                .Y2 = BY2
            End With

            LineRenderer.DrawStyledLine(Width, LineRenderer.GetLineFormat(GrpStruct), TempLine, ThePen)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.DrawLine(ThePen, BX1, BY1, BX2, BY2)

        End If

        ThePen.Dispose()

    End Sub

    ''' <summary>
    ''' Orders a vertical or horizontal segment the same way DrawGroupedLine does, with no type
    ''' remap and no added ends. It draws the segment even when a coordinate is negative.
    ''' </summary>
    Public Sub DrawSymbolLine(ByVal Width As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByRef GrpStruct As ChartStructures.LineGroupsStructure, ByRef KeyGrp As ChartStructures.SymbolGroupsStructure, ByRef g As Graphics)

        Dim TempLine As ChartStructures.LinePointsStructure
        Dim ThePen As Pen
        ThePen = New Pen(Color.Black, 1)

        Dim BX1 As Single
        Dim BX2 As Single
        Dim BY1 As Single
        Dim BY2 As Single

        Dim ZW As Single
        Dim ZH As Single

        ZW = Abs(X1 - X2)
        ZH = Abs(Y1 - Y2)
        BX1 = X1
        BX2 = X2
        BY1 = Y1
        BY2 = Y2

        If X1 = X2 Then
            If Y1 > Y2 Then
                BY1 = Y1
                BY2 = Y2
            Else
                BY1 = Y2
                BY2 = Y1
            End If
        ElseIf Y1 = Y2 Then
            If X1 < X2 Then
                BX1 = X1
                BX2 = X2
            Else
                BX1 = X2
                BX2 = X1
            End If
        End If

        With TempLine
            .BX1 = BX1
            .BY1 = BY1
            .BX2 = BX2
            .BY2 = BY2
            .X1 = BX1
            .X2 = BX2
            .Y1 = BY1
            .Y2 = BY2
        End With

        LineRenderer.DrawStyledLine(Width, LineRenderer.GetLineFormat(GrpStruct, KeyGrp), TempLine, ThePen)
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.DrawLine(ThePen, BX1, BY1,
                    BX2, BY2)

        ThePen.Dispose()
    End Sub

    ''' <summary>
    ''' Resets a scatter plot's text styling to defaults. Title1(2) gets the axis text color,
    ''' converted to an OLE color value, and the default plot font. It is then assigned to
    ''' Title2(2), Title2(3), Title1(3) and the labels of axes 0 to 3. The legend group count is
    ''' synced with the data, and only the legend's font name changes.
    ''' </summary>
    Public Sub ResetPlotLabels(ByRef PlotType As ChartStructures.ScatterPlotType)

        PlotType.Legend.NumGroups = PlotType.PlotData.NumGroups

        PlotType.Labs.Title1(2).Color = ColorTranslator.ToOle(ReportSettings.L_COLOR_TEXT_AXES(0))
        PlotType.Labs.Title1(2).Font = ReportSettings.PlotFontDefaults

        ' Title1(2) has to be set before these assignments, because each one takes its current
        ' contents.
        PlotType.Labs.Title2(2) = PlotType.Labs.Title1(2)
        PlotType.Labs.Title2(3) = PlotType.Labs.Title1(2)
        PlotType.Labs.Title1(3) = PlotType.Labs.Title1(2)
        PlotType.Axis(3).Label = PlotType.Labs.Title1(2)
        PlotType.Axis(2).Label = PlotType.Labs.Title1(2)
        PlotType.Axis(0).Label = PlotType.Labs.Title1(2)
        PlotType.Axis(1).Label = PlotType.Labs.Title1(2)
        PlotType.Legend.Label.Font.FontName = ReportSettings.PlotFontDefaults.FontName

    End Sub

    ''' <summary>The logarithm of x to the given base (x and base positive, base not 1).</summary>
    Public Function LogBase(ByVal x As Double, ByVal base As Double) As Double
        ' Math.Log of 0 is negative infinity and of a negative number NaN, so bad input gives a
        ' non-finite result instead of an error. For example, LogBase(8, 2) is 3.
        Return Math.Log(x) / Math.Log(base)
    End Function

    ''' <summary>
    ''' Rounds Info to a nice value of 1, 2, 5 or 10 times a power of MaxOriginal, which serves as
    ''' the base. Power is the floored logarithm of Info in that base, and X1 is the leftover
    ''' factor. With base 10 and Info 250, Power is 2, Temp 100 and X1 2.5. Type 0 uses thresholds
    ''' 1.5, 3 and 7 and gives 200; Type 1 rounds up and gives 500. Non-positive Info or base
    ''' returns 0, as does any Type other than 0 or 1.
    ''' </summary>
    Public Function NiceNumber(ByVal Info As Double, ByVal MaxOriginal As Double, ByVal Type As Integer) As Double
        Dim Project As Double
        Dim Minvalue As Double
        Dim Power As Integer
        Dim Temp As Double, X1 As Double

        If (Info > 0) And (MaxOriginal > 0) Then
            Power = CInt(Floor(LogBase(Info, MaxOriginal)))
            Temp = MaxOriginal ^ Power
            X1 = Info / Temp
            Select Case Type
                Case 0
                    If X1 < 1.5 Then
                        Minvalue = 1
                    ElseIf X1 < 3 Then
                        Minvalue = 2
                    ElseIf X1 < 7 Then
                        Minvalue = 5
                    Else
                        Minvalue = 10
                    End If
                Case 1
                    If X1 <= 1 Then
                        Minvalue = 1
                    ElseIf X1 <= 2 Then
                        Minvalue = 2
                    ElseIf X1 <= 5 Then
                        Minvalue = 5
                    Else
                        Minvalue = 10
                    End If
            End Select ' Type

            Project = Minvalue * Temp
        Else
            Project = 0
        End If

        NiceNumber = Project

    End Function

    ''' <summary>
    ''' Sets Meta.LegendLength from the longest of the legend title and the group labels
    ''' mLineKeyLab(1..NumGroups). That length, in characters and capped at 6, plus 2, is multiplied
    ''' by the legend font size and by 39. Example: a longest text of 10 characters at font size 10
    ''' gives (6 + 2) * 10 * 39 = 3120. Nothing changes when ReportSettings.ReduceRes is nonzero or
    ''' there are no groups.
    ''' </summary>
    Public Sub ComputeLegendWidth(ByRef PlotType As ChartStructures.ScatterPlotType, ByRef mLineKeyLab() As ChartStructures.SymType)

        Dim i As Integer

        If ReportSettings.ReduceRes = 0 Then
            If PlotType.Legend.NumGroups > 0 Then
                PlotType.Meta.LegendLength = Len(PlotType.Legend.Label.Text)

                For i = 1 To PlotType.Legend.NumGroups
                    If PlotType.Meta.LegendLength < Len(mLineKeyLab(i).Text) Then
                        PlotType.Meta.LegendLength = Len(mLineKeyLab(i).Text)
                    End If
                Next

                If PlotType.Meta.LegendLength > 6 Then
                    PlotType.Meta.LegendLength = 6
                End If

                PlotType.Meta.LegendLength = (PlotType.Meta.LegendLength + 2) * PlotType.Legend.Label.Font.Size * 39
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives a text line the layout of another (which layout is active, alignment, margins, rotation, shifts and
    ''' positions), keeping its own text, font and color.
    ''' </summary>
    Public Sub CopyTextLayout(ByVal source As ChartStructures.TextLineStructure, ByRef target As ChartStructures.TextLineStructure)
        ' LayType is assigned directly, while every array field goes through CopyOf. Replacing
        ' elements in the target's arrays later therefore does not change the source's arrays.
        target.LayType = source.LayType
        target.HortAlign = CopyOf(source.HortAlign)
        target.VertAlign = CopyOf(source.VertAlign)
        target.VertPosition = CopyOf(source.VertPosition)
        target.MarginAbove = CopyOf(source.MarginAbove)
        target.MarginBelow = CopyOf(source.MarginBelow)
        target.Rotation = CopyOf(source.Rotation)
        target.ShiftH = CopyOf(source.ShiftH)
        target.ShiftV = CopyOf(source.ShiftV)
        target.LocationH = CopyOf(source.LocationH)
        target.LocationV = CopyOf(source.LocationV)
    End Sub

    ''' <summary>The same for the text lines of pie labels.</summary>
    Public Sub CopyTextLayout(ByVal source As ChartStructures.TextPieLineStructure, ByRef target As ChartStructures.TextPieLineStructure)
        target.LayType = source.LayType
        target.HortAlign = CopyOf(source.HortAlign)
        target.VertAlign = CopyOf(source.VertAlign)
        target.VertPosition = CopyOf(source.VertPosition)
        target.MarginAbove = CopyOf(source.MarginAbove)
        target.MarginBelow = CopyOf(source.MarginBelow)
        target.Rotation = CopyOf(source.Rotation)
        target.ShiftH = CopyOf(source.ShiftH)
        target.ShiftV = CopyOf(source.ShiftV)
        target.LocationH = CopyOf(source.LocationH)
        target.LocationV = CopyOf(source.LocationV)
    End Sub

    ''' <summary>
    ''' Returns a copy of the array made with Array.Clone, so the target gets its own array. The
    ''' copy is shallow, so reference-type elements are still shared. Nothing yields Nothing, so an
    ''' absent setting stays absent.
    ''' </summary>
    Private Function CopyOf(Of T)(ByVal values() As T) As T()
        If values Is Nothing Then Return Nothing
        Return CType(values.Clone, T())
    End Function
End Module
End Namespace

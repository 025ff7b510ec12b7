' Builds chart axes from stored axis parameter records by creating a numeric or ordinal scale
' configurator, styling it, and assigning it to a caller-supplied axis. Each builder runs the same
' sequence of shared helpers: ruler line, title, major ticks, labels, minor ticks, then major and
' minor grids. The helpers write into style objects passed ByRef from the configurator. Numeric
' axes also get an explicit view range, and ordinal axes get their label text from the parameter
' record.
Imports BRAVATRO.Enums
Imports System.Drawing
Imports Nevron.Chart
Imports Nevron.GraphicsCore
Imports Nevron.Presentation
Imports Nevron

Namespace Charting
Partial Module AxisBuilder
    ''' <summary>
    ''' Selects the title alignment mapping and the grid walls; Left2 and MeanYFill share one branch
    ''' everywhere they are tested.
    ''' </summary>
    Public Enum AxisSide
        Left2
        MeanYFill
        Bottom2
        MeanXLine
        Front
    End Enum
    ''' <summary>
    ''' Chooses which tick record, major or minor, ConfigureTickStyles reads.
    ''' </summary>
    Public Enum TickKind
        Major
        Minor
    End Enum

    Public Sub ConfigureNumericAxis(ByVal side As AxisSide, ByVal parms As ChartStructures.AxisParmsType, ByRef axis As NAxis, Optional ByVal clipMode As AxisClipMode = CType(2, AxisClipMode))
        Dim maxValue, minValue As Double
        ' A Scale of 1 builds a linear scale; every other value falls to the logarithmic branch.
        If parms.Scale = 1 Then
            Dim linear As New NLinearScaleConfigurator()
            ApplyRulerStyle(parms.Line, linear.RulerStyle)
            ApplyScaleTitle(side, parms.Label, linear.Title)
            ConfigureTickStyles(TickKind.Major, parms, linear.OuterMajorTickStyle, linear.InnerMajorTickStyle)
            ApplyLabelStyle(parms.Ref.Label, linear.LabelStyle)
            ConfigureTickStyles(TickKind.Minor, parms, linear.OuterMinorTickStyle, linear.InnerMinorTickStyle)
            ConfigureGridStyles(side, parms.GridMajor, linear.MajorGridStyle)
            ConfigureGridStyles(side, parms.GridMinor, linear.MinorGridStyle)
            ConfigureLinearScale(parms, linear)
            axis.ScaleConfigurator = linear
            minValue = parms.Ref.Minimum
            maxValue = parms.Ref.Maximum
        Else
            Dim logScale As New NLogarithmicScaleConfigurator()
            ApplyRulerStyle(parms.Line, logScale.RulerStyle)
            ApplyScaleTitle(side, parms.Label, logScale.Title)
            ConfigureTickStyles(TickKind.Major, parms, logScale.OuterMajorTickStyle, logScale.InnerMajorTickStyle)
            ApplyLabelStyle(parms.Ref.Label, logScale.LabelStyle)
            ConfigureTickStyles(TickKind.Minor, parms, logScale.OuterMinorTickStyle, logScale.InnerMinorTickStyle)
            ConfigureGridStyles(side, parms.GridMajor, logScale.MajorGridStyle)
            ConfigureGridStyles(side, parms.GridMinor, logScale.MinorGridStyle)
            ConfigureLogScale(parms, logScale)
            axis.ScaleConfigurator = logScale
            ' Stored limits are exponents here, so with a base of 10, limits of -1 and 3 become a
            ' view range of 0.1 to 1000. The base is read after ConfigureLogScale, so it reflects
            ' whatever that call set.
            minValue = Math.Pow(logScale.LogarithmBase, parms.Ref.Minimum)
            maxValue = Math.Pow(logScale.LogarithmBase, parms.Ref.Maximum)
        End If
        ' Fixes the visible range to the stored limits, overriding any range derived from the
        ' data.
        axis.View = New NRangeAxisView(New NRange1DD(minValue, maxValue), True, True)
        axis.ClipMode = clipMode
        axis.Visible = True
    End Sub

    ''' <summary>
    ''' Ordinal axes get no explicit view range, unlike numeric ones.
    ''' </summary>
    Public Sub ConfigureOrdinalAxis(ByVal side As AxisSide, ByVal parms As ChartStructures.AxisParmsType, ByRef axis As NAxis)
        Dim ordinal As New NOrdinalScaleConfigurator()
        ' With automatic labels off, only the text added below appears at the ticks.
        ordinal.AutoLabels = False
        Dim index As Integer
        ApplyRulerStyle(parms.Line, ordinal.RulerStyle)
        ApplyScaleTitle(side, parms.Label, ordinal.Title)
        ConfigureTickStyles(TickKind.Major, parms, ordinal.OuterMajorTickStyle, ordinal.InnerMajorTickStyle)
        ' When the reference label is inactive, no labels are added and the label style is left at
        ' its default.
        If parms.Ref.Label.Active <> 0 Then
            ' RefLab is read from index 1 upward, and a MajorCount of zero adds nothing.
            For index = 1 To parms.Ref.MajorCount
                ordinal.Labels.Add(parms.Ref.RefLab(index))
            Next
            ApplyLabelStyle(parms.Ref.Label, ordinal.LabelStyle)
        End If
        ConfigureTickStyles(TickKind.Minor, parms, ordinal.OuterMinorTickStyle, ordinal.InnerMinorTickStyle)
        ConfigureGridStyles(side, parms.GridMajor, ordinal.MajorGridStyle)
        ConfigureGridStyles(side, parms.GridMinor, ordinal.MinorGridStyle)
        axis.ScaleConfigurator = ordinal
        axis.ClipMode = CType(2, AxisClipMode)
        axis.Visible = True
    End Sub

    ''' <summary>
    ''' Leaves the title untouched when it is inactive or its text is blank or whitespace only.
    ''' </summary>
    Public Sub ApplyScaleTitle(ByVal side As AxisSide, ByVal label As ChartStructures.TextLineStructure, ByRef title As NScaleTitleStyle)
        If label.Active <> 0 Then
            If Trim(label.Text) <> "" Then
                title.Text = label.Text
                ApplyTextStyle(label, title.TextStyle)
                title.ContentAlignment = ContentAlignment.TopCenter
                Select Case side
                    Case AxisSide.Left2, AxisSide.MeanYFill
                        ' Vertical sides map code 0 to Right and code 2 to Center, while
                        ' horizontal sides map 0 to Center and 2 to Right. Unlisted codes keep the
                        ' previous alignment.
                        Select Case label.HortAlign(0)
                            Case 0
                                title.RulerAlignment = HorzAlign.Right
                            Case 1
                                title.RulerAlignment = HorzAlign.Left
                            Case 2
                                title.RulerAlignment = HorzAlign.Center
                        End Select
                    Case AxisSide.MeanXLine, AxisSide.Bottom2, AxisSide.Front
                        Select Case label.HortAlign(0)
                            Case 0
                                title.RulerAlignment = HorzAlign.Center
                            Case 1
                                title.RulerAlignment = HorzAlign.Left
                            Case 2
                                title.RulerAlignment = HorzAlign.Right
                        End Select
                End Select
                ' Only element 0 of the per-label arrays is used.
                title.RulerOffset = New NLength(label.ShiftH(0))
                title.Offset = New NLength(label.MarginAbove(0))
                ApplyLabelAngle(label, title.Angle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Outer and inner tick styles share one colour, width and length, and differ only in
    ''' visibility.
    ''' </summary>
    Public Sub ConfigureTickStyles(ByVal kind As TickKind, ByVal parms As ChartStructures.AxisParmsType, ByRef outerStyle As NScaleTickStyle, ByRef innerStyle As NScaleTickStyle)
        Dim tickColor As Color
        Dim tick As ChartStructures.TickmarkStructure
        Select Case kind
            Case TickKind.Major
                tick = parms.TickMajor
            Case TickKind.Minor
                tick = parms.TickMinor
        End Select
        ' Axis-sourced ticks take their colour and alpha from the axis line's selected group.
        ' SingleBase ticks use their own fill, although both stroke calls below pass the tick's
        ' transparency. Other sources leave tickColor unset.
        Select Case tick.FillSource
            Case _ObjectFormatSource.Axis
                tickColor = Color.FromArgb(AxisRangeCalculator.TransparencyToAlpha(parms.Line.Group(parms.Line.Grp).Transparency), parms.Line.Group(parms.Line.Grp).Fill.SolidColor)
            Case _ObjectFormatSource.SingleBase
                tickColor = Color.FromArgb(AxisRangeCalculator.TransparencyToAlpha(tick.Transparency), tick.TickFill.SolidColor)
        End Select
        ' Position 0 shows outer ticks only, 1 shows inner ticks only, and any other value shows
        ' both. An Active of 0 hides both.
        outerStyle.Visible = Not (tick.Active = 0) And Not (tick.Position = 1)
        outerStyle.Length = New NLength(tick.Length)
        ApplyStrokeStyle(tickColor, tick.Transparency, tick.Width, _3DPatternChoice.Solid, outerStyle.LineStyle)
        innerStyle.Visible = Not (tick.Active = 0) And Not (tick.Position = 0)
        innerStyle.Length = New NLength(tick.Length)
        ApplyStrokeStyle(tickColor, tick.Transparency, tick.Width, _3DPatternChoice.Solid, innerStyle.LineStyle)
    End Sub

    ''' <summary>
    ''' The stroke is styled before the visibility test, so a hidden grid still carries its line
    ''' settings.
    ''' </summary>
    Public Sub ConfigureGridStyles(ByVal side As AxisSide, ByVal parms As ChartStructures.GridParmsType, ByRef grid As NScaleGridStyle)
        Dim showGrid As Boolean
        ApplyStrokeStyle(parms.Line.Group(parms.Line.Grp), grid.LineStyle)
        showGrid = Not (parms.Active = 0)
        ' Each side group toggles four walls with the same flag, and some walls appear in more
        ' than one group. Sides outside these cases leave wall visibility unchanged.
        Select Case side
            Case AxisSide.Left2, AxisSide.MeanYFill
                grid.SetShowAtWall(CType(0, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(1, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(2, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(3, ChartWallType), showGrid)
            Case AxisSide.MeanXLine, AxisSide.Bottom2
                grid.SetShowAtWall(CType(4, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(1, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(5, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(3, ChartWallType), showGrid)
            Case AxisSide.Front
                grid.SetShowAtWall(CType(4, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(0, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(5, ChartWallType), showGrid)
                grid.SetShowAtWall(CType(2, ChartWallType), showGrid)
        End Select
    End Sub
End Module
End Namespace

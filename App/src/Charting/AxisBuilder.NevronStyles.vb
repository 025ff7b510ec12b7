Imports Nevron.Chart
Imports Nevron.GraphicsCore

Namespace Charting
Partial Module AxisBuilder
    ''' <summary>The stroke patterns a 3-D chart's lines are drawn with.</summary>
    Public Enum _3DPatternChoice
        Solid = 0
        PatternType1 = 1
    End Enum

    ' ---- The program's line, fill and text settings as the 3-D chart's styles. A transparency is in
    ' percent (0 opaque, 100 clear) and becomes the color's alpha.

    ''' <summary>A color with the alpha of a transparency in percent.</summary>
    Private Function WithTransparency(ByVal color As Color, ByVal transparency As Integer) As Color
        Return Color.FromArgb(AxisRangeCalculator.TransparencyToAlpha(transparency), color)
    End Function

    ''' <summary>A stroke of the color, transparency and width; pattern 0 is solid, any other a dash.</summary>
    Public Sub ApplyStrokeStyle(ByVal color As Color, ByVal transparency As Integer, ByVal width As Integer, ByVal pattern As Integer, ByRef stroke As NStrokeStyle)
        If stroke Is Nothing Then stroke = New NStrokeStyle
        stroke.Color = WithTransparency(color, transparency)
        stroke.Width = New NLength(width)
        stroke.Pattern = If(pattern = 0, LinePattern.Solid, LinePattern.Dash)
    End Sub

    ''' <summary>The stroke of a line setting: its color, transparency and width.</summary>
    Public Sub ApplyStrokeStyle(ByVal line As ChartStructures.LineStructure, ByRef stroke As NStrokeStyle)
        ApplyStrokeStyle(line, line.Style.Width, stroke)
    End Sub

    ''' <summary>The stroke of a line setting drawn at the given width.</summary>
    Public Sub ApplyStrokeStyle(ByVal line As ChartStructures.LineStructure, ByVal width As Integer, ByRef stroke As NStrokeStyle)
        ApplyStrokeStyle(Color.FromArgb(ChartAxisHelpers.GetFillArgb(line.Fill)), line.Transparency, width, 0, stroke)
    End Sub

    ''' <summary>ApplyStrokeStyle under the name the chart builders also use.</summary>
    Public Sub SetStrokeStyle(ByVal color As Color, ByVal transparency As Integer, ByVal width As Integer, ByVal pattern As Integer, ByRef stroke As NStrokeStyle)
        ApplyStrokeStyle(color, transparency, width, pattern, stroke)
    End Sub

    Public Sub SetStrokeStyle(ByVal line As ChartStructures.LineStructure, ByRef stroke As NStrokeStyle)
        ApplyStrokeStyle(line, stroke)
    End Sub

    Public Sub SetStrokeStyle(ByVal line As ChartStructures.LineStructure, ByVal width As Integer, ByRef stroke As NStrokeStyle)
        ApplyStrokeStyle(line, width, stroke)
    End Sub

    Public Sub cfLineStructureToNevron(ByVal line As ChartStructures.LineStructure, ByRef stroke As NStrokeStyle)
        ApplyStrokeStyle(line, stroke)
    End Sub

    ''' <summary>A plain color fill of the color and transparency.</summary>
    Public Sub SetColorFill(ByVal color As Color, ByVal transparency As Integer, ByRef fill As NFillStyle)
        fill = New NColorFillStyle(WithTransparency(color, transparency)) With {.Transparency = transparency}
    End Sub

    Public Sub SetFillStyle(ByVal color As Color, ByVal transparency As Integer, ByRef fill As NFillStyle)
        SetColorFill(color, transparency, fill)
    End Sub

    Public Sub ApplyFillStyle(ByVal color As Color, ByVal transparency As Integer, ByRef fill As NFillStyle)
        SetColorFill(color, transparency, fill)
    End Sub

    Public Sub cfNOVColor(ByVal color As Color, ByVal transparency As Integer, ByRef fill As NFillStyle)
        SetColorFill(color, transparency, fill)
    End Sub

    ''' <summary>A frame of the color, transparency and width (width 0: no frame).</summary>
    Public Sub SetFrameStyle(ByVal color As Color, ByVal transparency As Integer, ByVal width As Integer, ByRef frame As NStandardFrameStyle)
        If frame Is Nothing Then frame = New NStandardFrameStyle
        frame.Color = WithTransparency(color, transparency)
        frame.Width = New NLength(width)
        frame.Visible = width > 0
    End Sub

    Public Sub ApplyFrameStyle(ByVal color As Color, ByVal transparency As Integer, ByVal width As Integer, ByRef frame As NStandardFrameStyle)
        SetFrameStyle(color, transparency, width, frame)
    End Sub

    ''' <summary>The text style of a text line: its font, color and transparency and its rotation.</summary>
    Public Sub ApplyTextStyle(ByVal textLine As ChartStructures.TextLineStructure, ByRef style As NTextStyle)
        If style Is Nothing Then style = New NTextStyle
        Dim fontStyle As FontStyle = FontStyle.Regular
        If textLine.Font.Bold <> 0 Then fontStyle = fontStyle Or FontStyle.Bold
        If textLine.Font.Italics <> 0 Then fontStyle = fontStyle Or FontStyle.Italic
        If textLine.Font.Underline <> 0 Then fontStyle = fontStyle Or FontStyle.Underline
        style.FontStyle = New NFontStyle(If(textLine.Font.FontName, "Arial"), textLine.Font.Size, fontStyle)
        SetColorFill(ColorTranslator.FromOle(textLine.Color), textLine.Transparency, style.FillStyle)
        If textLine.Rotation IsNot Nothing Then style.Orientation = textLine.Rotation(textLine.LayType)
    End Sub

    Public Sub SetTextStyle(ByVal textLine As ChartStructures.TextLineStructure, ByRef style As NTextStyle)
        ApplyTextStyle(textLine, style)
    End Sub

    ''' <summary>An axis scale's labels: shown when the text line is active, in its text style.</summary>
    Public Sub ApplyLabelStyle(ByVal textLine As ChartStructures.TextLineStructure, ByRef style As NScaleLabelStyle)
        style.Visible = textLine.Active <> 0
        ApplyTextStyle(textLine, style.TextStyle)
        ApplyLabelAngle(textLine, style.Angle)
    End Sub

    ''' <summary>The angle of a scale's title or labels: the text line's rotation.</summary>
    Public Sub ApplyLabelAngle(ByVal textLine As ChartStructures.TextLineStructure, ByRef angle As NScaleLabelAngle)
        If textLine.Rotation Is Nothing Then Exit Sub
        angle = New NScaleLabelAngle(textLine.Rotation(textLine.LayType))
    End Sub

    ''' <summary>An axis line: drawn when active, in the stroke of its current group.</summary>
    Public Sub ApplyRulerStyle(ByVal line As ChartStructures.LineGroupsStructure, ByRef ruler As NScaleRulerStyle)
        ruler.Visible = line.Active <> 0
        ApplyStrokeStyle(line.Group(line.Grp), ruler.BorderStyle)
    End Sub

    ''' <summary>A linear scale: its label format from the axis's decimals.</summary>
    Public Sub ConfigureLinearScale(ByVal parms As ChartStructures.AxisParmsType, ByRef scale As NLinearScaleConfigurator)
        scale.LabelStyle.Format = "F" & Math.Max(0, parms.Ref.DecimalsIn)
    End Sub

    ''' <summary>A logarithmic scale to the base of the axis (LogBaseId + 2, as AxisRangeCalculator reads it).</summary>
    Public Sub ConfigureLogScale(ByVal parms As ChartStructures.AxisParmsType, ByRef scale As NLogarithmicScaleConfigurator)
        scale.LogarithmBase = parms.LogBaseId + 2
    End Sub

    ''' <summary>A length in points.</summary>
    Public Function ToLength(ByVal value As Double) As NLength
        Return New NLength(CSng(value))
    End Function

    Public Function CreateLength(ByVal value As Double) As NLength
        Return ToLength(value)
    End Function

    Public Function CreateSize(ByVal width As Double, ByVal height As Double) As NSizeL
        Return New NSizeL(CSng(width), CSng(height))
    End Function

    ''' <summary>Margins in points, in the order left, top, right, bottom.</summary>
    Public Function CreateMargins(ByVal left As Double, ByVal top As Double, ByVal right As Double, ByVal bottom As Double) As NMarginsL
        Return New NMarginsL(CSng(left), CSng(top), CSng(right), CSng(bottom))
    End Function

    Public Function MakeMargins(ByVal left As Double, ByVal top As Double, ByVal right As Double, ByVal bottom As Double) As NMarginsL
        Return CreateMargins(left, top, right, bottom)
    End Function

    ''' <summary>The point shape of a symbol shape: squares as bars, triangles as cones, the rest as spheres.</summary>
    Public Function GetPointShape(ByVal shape As BRAVATRO.Enums._SymbolShapes) As PointShape
        Select Case shape
            Case BRAVATRO.Enums._SymbolShapes.Square
                Return PointShape.Bar
            Case BRAVATRO.Enums._SymbolShapes.TriangleUp
                Return PointShape.Cone
            Case BRAVATRO.Enums._SymbolShapes.TriangleDown
                Return PointShape.InvertedCone
            Case Else
                Return PointShape.Sphere
        End Select
    End Function

    ''' <summary>The marker of a symbol: its fill, border and size, as ApplySymbolStyle gives a point series.</summary>
    Public Sub ApplySymbolStyle(ByVal Symbol As ChartStructures.SymbolStructure, ByRef marker As NMarkerStyle)
        With Symbol
            marker.PointShape = GetPointShape(DirectCast(.Shape.Value, BRAVATRO.Enums._SymbolShapes))
            SetFillStyle(.Fill.SolidColor, .FillTransparency, marker.FillStyle)
            marker.Width = New NLength(2.4F * (.PcntSize / 100.0F), NRelativeUnit.ParentPercentage)
            marker.Height = marker.Width
            SetStrokeStyle(.BorderColor, .BorderColorTransparency, CInt(.BorderWidth), 1, marker.BorderStyle)
        End With
    End Sub
End Module
End Namespace

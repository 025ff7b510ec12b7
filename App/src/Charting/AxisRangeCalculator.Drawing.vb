Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' Writes the text of a text line in its font, color and transparency, turned by its rotation. Mode 4 centers
    ''' the text on (x, y); any other mode places it in the box of the given width and height whose top left is
    ''' (x, y), aligned left, centered or right (HortAlign 0, 1, 2).
    ''' </summary>
    Public Sub DrawText(ByVal textLine As ChartStructures.TextLineStructure, ByVal width As Single, ByVal height As Single, ByVal x As Single, ByVal y As Single, ByVal mode As Integer, ByRef g As Graphics)
        If String.IsNullOrEmpty(textLine.Text) Then Exit Sub
        Dim style As FontStyle = FontStyle.Regular
        If textLine.Font.Bold <> 0 Then style = style Or FontStyle.Bold
        If textLine.Font.Italics <> 0 Then style = style Or FontStyle.Italic
        If textLine.Font.Underline <> 0 Then style = style Or FontStyle.Underline
        Dim align As Integer = 0
        Dim rotation As Integer = 0
        If textLine.HortAlign IsNot Nothing AndAlso textLine.LayType <= textLine.HortAlign.GetUpperBound(0) Then align = textLine.HortAlign(textLine.LayType)
        If textLine.Rotation IsNot Nothing AndAlso textLine.LayType <= textLine.Rotation.GetUpperBound(0) Then rotation = textLine.Rotation(textLine.LayType)
        Using font As New Font(If(String.IsNullOrEmpty(textLine.Font.FontName), "Arial", textLine.Font.FontName), CSng(Math.Max(1, textLine.Font.Size)), style)
            Using brush As New SolidBrush(Color.FromArgb(TransparencyToAlpha(textLine.Transparency), ColorTranslator.FromOle(textLine.Color)))
                Dim size As SizeF = g.MeasureString(textLine.Text, font)
                Dim left As Single
                Dim top As Single
                If mode = 4 Then
                    left = x - size.Width / 2
                    top = y - size.Height / 2
                Else
                    Select Case align
                        Case 1
                            left = x + (width - size.Width) / 2
                        Case 2
                            left = x + width - size.Width
                        Case Else
                            left = x
                    End Select
                    top = y + (height - size.Height) / 2
                End If
                Dim state As Drawing2D.GraphicsState = g.Save()
                ' The text turns about its own center (counterclockwise for a positive rotation).
                g.TranslateTransform(left + size.Width / 2, top + size.Height / 2)
                g.RotateTransform(-rotation)
                g.DrawString(textLine.Text, font, brush, -size.Width / 2, -size.Height / 2)
                g.Restore(state)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes a pie label as DrawText writes a text line. With RotationType 0 the text keeps its own
    ''' rotation; any other rotation type turns it by angle, the middle of its slice in degrees.
    ''' </summary>
    Public Sub DrawPieText(ByVal textLine As ChartStructures.TextPieLineStructure, ByVal width As Single, ByVal height As Single, ByVal x As Single, ByVal y As Single, ByVal mode As Integer, ByRef g As Graphics, ByVal angle As Single)
        Dim line As New ChartStructures.TextLineStructure
        line.Text = textLine.Text
        line.Font = textLine.Font
        line.Color = textLine.Color
        line.Transparency = textLine.Transparency
        line.LayType = textLine.LayType
        line.HortAlign = textLine.HortAlign
        line.Rotation = If(textLine.Rotation Is Nothing, Nothing, DirectCast(textLine.Rotation.Clone(), Integer()))
        If textLine.RotationType <> 0 Then
            If line.Rotation Is Nothing OrElse line.LayType > line.Rotation.GetUpperBound(0) Then ReDim Preserve line.Rotation(line.LayType)
            line.Rotation(line.LayType) = CInt(angle)
        End If
        DrawText(line, width, height, x, y, mode, g)
    End Sub

    ''' <summary>
    ''' Draws a symbol in the middle of a button's picture (a new picture of the old one's size, 24 by 24 when
    ''' there is none): mode 0 on a clear ground, other modes on white.
    ''' </summary>
    Public Sub DrawSymbolImage(ByVal mode As Integer, ByVal symbol As ChartStructures.SymbolStructure, ByRef image As Image)
        Dim width As Integer = 24
        Dim height As Integer = 24
        If image IsNot Nothing Then
            width = Math.Max(1, image.Width)
            height = Math.Max(1, image.Height)
        End If
        Dim picture As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(picture)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If mode <> 0 Then g.Clear(Color.White)
            LineRenderer.DrawSymbol(symbol, width / 2.0F, height / 2.0F, g)
        End Using
        image = picture
    End Sub


    ''' <summary>
    ''' Sets the data range (minimum to maximum, taken to the axis scale) of an axis and of its twin on the
    ''' opposite side, and the nice range around it that ComputeAxisScale turns into the axis ends: on a log axis
    ''' the whole exponents around the data, else the outer ticks that ChartHelpers.DoMeta chooses (data 3 to 47
    ''' gives 0 to 50).
    ''' </summary>
    Public Sub SetAxisRange(ByRef axis As ChartStructures.AxisParmsType, ByRef twin As ChartStructures.AxisParmsType, ByVal minimum As Double, ByVal maximum As Double)
        Dim low As Double = TransformValue(minimum, axis.Scale, axis.LogBaseId)
        Dim high As Double = TransformValue(maximum, axis.Scale, axis.LogBaseId)
        If low = -1.7E+308 Then low = If(high <> -1.7E+308, high - 1, 0)
        If high = -1.7E+308 Then high = low + 1
        Dim niceLow As Double
        Dim niceHigh As Double
        If axis.Scale = LogScale Then
            niceLow = Math.Floor(low)
            niceHigh = Math.Ceiling(high)
            If niceHigh <= niceLow Then niceHigh = niceLow + 1
        Else
            Dim ticks As ChartStructures.MetaRefNumbersType
            ticks.InMin = low
            ticks.InMax = high
            ChartHelpers.DoMeta(ticks)
            niceLow = ticks.OutMin
            niceHigh = ticks.OutMax
        End If
        axis.Ref.DataMin = low
        axis.Ref.DataMax = high
        axis.Ref.DataMinNice = niceLow
        axis.Ref.DataMaxNice = niceHigh
        twin.Ref.DataMin = low
        twin.Ref.DataMax = high
        twin.Ref.DataMinNice = niceLow
        twin.Ref.DataMaxNice = niceHigh
    End Sub

    ''' <summary>
    ''' Joins a horizontal axis and the vertical axis it crosses: each learns the other's scale and log base, in
    ''' which its crossing point is given (ScaleOpposite, LogBaseIdOpposite).
    ''' </summary>
    Public Sub LinkAxes(ByRef horizontal As ChartStructures.AxisParmsType, ByRef vertical As ChartStructures.AxisParmsType)
        horizontal.ScaleOpposite = vertical.Scale
        horizontal.LogBaseIdOpposite = vertical.LogBaseId
        vertical.ScaleOpposite = horizontal.Scale
        vertical.LogBaseIdOpposite = horizontal.LogBaseId
    End Sub
End Module
End Namespace

' Renders small preview bitmaps of a styled line and turns numeric arrow-style codes into GDI+ pen
' caps. It also frames a PictureBox, measures the width of a chart symbol and resets error-bar
' settings to defaults. Each render method fills a LinePointsStructure with endpoints and bounds
' and passes it and the pen to a preparing helper. It then sets the pen width, begin cap, end cap
' and dash pattern, and draws the line and a frame onto a new bitmap returned through the ByRef
' Image. ApplyArrowCap and ApplyDashPattern only change the pen, so they must run before the line
' is drawn.
Imports Charting.ChartStructures

Namespace Charting
Partial Module ChartHelpers
    ''' <summary>
    ''' Builds a preview of Group(0)'s line style, the only group read here: a line inset by
    ''' GridLines inside a frame of Color and Thickness. The new bitmap is handed back through
    ''' Image, and nothing here disposes what Image held before.
    ''' </summary>
    Public Sub RenderLineGroup(ByVal VFTheory As Integer, ByVal HFTheory As Integer, ByVal GridLines As Integer, ByVal Color As Color, ByVal Thickness As Integer, ByVal LineGroups As LineGroupsStructure, ByRef Image As Image)
        Dim ImageAreaGr As Bitmap
        Dim LPS As LinePointsStructure
        ' LinePen is Nothing until LayoutArrowBounds runs, and the lines after that call set its
        ' members, so the call must leave a pen in it or the Width assignment fails.
        Dim LinePen As Pen = Nothing

        ' The endpoints are inset by GridLines from the left and right. For example, HFTheory 100
        ' and GridLines 5 give X1 5, X2 100 - 5 - 2 = 93 and Y1 4, so the line sits near the top.
        LPS.X1 = GridLines
        LPS.Y1 = GridLines - 1
        LPS.X2 = HFTheory - GridLines - 2
        LPS.Y2 = GridLines - 1
        ' The B fields carry the whole bitmap rectangle, from 0,0 to HFTheory,VFTheory, to the
        ' helper.
        LPS.BX1 = 0
        LPS.BY1 = 0
        LPS.BX2 = HFTheory
        LPS.BY2 = VFTheory
        Call LayoutArrowBounds(0, LineGroups, LPS, LinePen)

        ' Width, caps and dash are set after the helper, so these are what the pen carries when
        ' drawing. Style 0 in ApplyArrowCap leaves in place whatever cap the pen already has.
        LinePen.Width = LineGroups.Group(0).Style.Width
        ' The first argument picks the line end: 0 sets the start cap from BeginArrow and 1 sets
        ' the end cap from EndArrow.
        Call ApplyArrowCap(0, LineGroups.Group(0).Style.BeginArrow, LinePen)
        Call ApplyArrowCap(1, LineGroups.Group(0).Style.EndArrow, LinePen)
        Call ApplyDashPattern(LineGroups.Group(0).Style.Pattern.PatternChoice, LinePen)

        ImageAreaGr = New Bitmap(HFTheory, VFTheory)

        Using GP As Graphics = Graphics.FromImage(ImageAreaGr)
            ' Anti-aliasing smooths the slanted arms of arrowheads and the edges of round caps.
            GP.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Both endpoints take LPS.Y1, so the line is drawn horizontally whatever Y2 holds.
            Call GP.DrawLine(LinePen, LPS.X1, LPS.Y1, LPS.X2, LPS.Y1)
            Using LineSymb As New Pen(Color, Thickness)
                ' DrawRectangle covers width + 1 pixels, so subtracting 1 keeps the right and
                ' bottom frame edges inside the bitmap.
                Call GP.DrawRectangle(LineSymb, 0, 0, HFTheory - 1, VFTheory - 1)
            End Using
        End Using

        ' The caller now holds the bitmap. The pen is disposed only after drawing has finished
        ' with it.
        Image = ImageAreaGr
        LinePen.Dispose()
    End Sub
    ''' <summary>
    ''' Same preview as RenderLineGroup, but for a single LineStructure, with the line vertically
    ''' centred and a fixed left inset of 13 pixels.
    ''' </summary>
    Public Sub RenderLineSample(ByVal VFTheory As Integer, ByVal HFTheory As Integer, ByVal GridLines As Integer, ByVal Color As Color, ByVal Thickness As Integer, ByVal LineStructureP As LineStructure, ByRef Image As Image)
        Dim ImageAreaGr As Bitmap
        Dim LPS As LinePointsStructure
        Dim LinePen As Pen

        ' The pen is created before BuildArrowPen, so this helper receives an existing black pen
        ' rather than Nothing.
        LinePen = New Pen(Drawing.Color.Black)

        ' For example, HFTheory 100 and VFTheory 20 give X1 13, Y1 20 / 2 - 1 = 9 and X2 100 - 13
        ' - 2 = 85.
        LPS.X1 = 13
        LPS.Y1 = VFTheory / 2.0# - 1
        LPS.X2 = HFTheory - LPS.X1 - 2
        LPS.Y2 = LPS.Y1
        LPS.BX1 = 0
        LPS.BY1 = 0
        LPS.BX2 = HFTheory
        LPS.BY2 = VFTheory
        Call BuildArrowPen(0, LineStructureP, LPS, LinePen)

        ' As in RenderLineGroup, the style's width, caps and dash are applied after the helper, in
        ' that order, and override the pen's earlier settings except where a code means no change.
        LinePen.Width = LineStructureP.Style.Width
        Call ApplyArrowCap(0, LineStructureP.Style.BeginArrow, LinePen)
        Call ApplyArrowCap(1, LineStructureP.Style.EndArrow, LinePen)
        Call ApplyDashPattern(LineStructureP.Style.Pattern.PatternChoice, LinePen)

        ImageAreaGr = New Bitmap(HFTheory, VFTheory)

        Using GP As Graphics = Graphics.FromImage(ImageAreaGr)
            GP.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Call GP.DrawLine(LinePen, LPS.X1, LPS.Y1, LPS.X2, LPS.Y1)
            Using LineSymb As New Pen(Color, Thickness)
                ' Here the frame is shrunk by GridLines rather than by 1. GridLines 1 matches
                ' RenderLineGroup's frame, and larger values pull the right and bottom edges
                ' inward.
                Call GP.DrawRectangle(LineSymb, 0, 0, HFTheory - GridLines, VFTheory - GridLines)
            End Using
        End Using

        Image = ImageAreaGr
        LinePen.Dispose()
    End Sub

    ''' <summary>
    ''' Def 0 sets the start cap, and any other value sets the end cap. EndStyle picks one of 40
    ''' shapes, grouped in families of sizes. EndStyle 0, or any value outside 1 to 40, leaves the
    ''' pen unchanged. Custom cap geometry is scaled by the pen width in GDI+, so each figure grows
    ''' with the line.
    ''' </summary>
    Public Sub ApplyArrowCap(ByVal Def As Integer, ByVal EndStyle As Integer, ByRef Pen As Pen)
        ' Codes holds the size of the chosen figure. Because it is a Single, 9/2 and 15/2 keep
        ' their halves as 4.5 and 7.5.
        Dim Codes As Single

        ' A fresh path is made on each call, each case adds its one figure to it, and the path is
        ' disposed when the method ends.
        Using EndFig = New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)

            Select Case EndStyle
                ' The pen keeps whatever start or end cap it already had.
                Case 0 'None
                Case 1
                    ' Cases 1 to 5 draw an open V: two strokes from the tip at the line end back
                    ' to (-Codes, -Codes) and (+Codes, -Codes), a right-angled arrowhead of size
                    ' 1.5, 3, 4.5, 6 or 7.5.
                    Codes = 1.5
                    EndFig.AddLine(0, 0, -Codes, -Codes)
                    EndFig.AddLine(0, 0, +Codes, -Codes)

                    ' The path goes in as the stroke path, with Nothing as the fill path, so the
                    ' figure is drawn as outline only.
                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        ' Every cap-setting case repeats this choice: Def 0 goes to the start of
                        ' the line, anything else to the end.
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 2
                    Codes = 3
                    EndFig.AddLine(0, 0, -Codes, -Codes)
                    EndFig.AddLine(0, 0, +Codes, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 3
                    Codes = 9.0# / 2.0#
                    EndFig.AddLine(0, 0, -Codes, -Codes)
                    EndFig.AddLine(0, 0, +Codes, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 4
                    Codes = 6
                    EndFig.AddLine(0, 0, -Codes, -Codes)
                    EndFig.AddLine(0, 0, +Codes, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 5
                    Codes = 15.0 / 2.0
                    EndFig.AddLine(0, 0, -Codes, -Codes)
                    EndFig.AddLine(0, 0, +Codes, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 6
                    ' Cases 6 to 10 halve the spread of the arms. With Codes 3 they reach (±1.5,
                    ' -3), a narrower V than in cases 1 to 5.
                    Codes = 3.0 / 2.0
                    EndFig.AddLine(0, 0, -Codes / 2, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 2, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 7
                    Codes = 3
                    EndFig.AddLine(0, 0, -Codes / 2, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 2, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 8
                    Codes = 9.0# / 2.0#
                    EndFig.AddLine(0, 0, -Codes / 2, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 2, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 9
                    Codes = 6
                    EndFig.AddLine(0, 0, -Codes / 2, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 2, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 10
                    Codes = 15.0 / 2.0
                    EndFig.AddLine(0, 0, -Codes / 2, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 2, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 11
                    ' Cases 11 to 15 narrow it further, to a third. Codes 4.5 gives arms reaching
                    ' (±1.5, -4.5).
                    Codes = 3.0 / 2.0
                    EndFig.AddLine(0, 0, -Codes / 3, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 3, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 12
                    Codes = 3
                    EndFig.AddLine(0, 0, -Codes / 3, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 3, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 13
                    Codes = 9.0# / 2.0#
                    EndFig.AddLine(0, 0, -Codes / 3, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 3, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 14
                    Codes = 6
                    EndFig.AddLine(0, 0, -Codes / 3, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 3, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 15
                    Codes = 15.0 / 2.0
                    EndFig.AddLine(0, 0, -Codes / 3, -Codes)
                    EndFig.AddLine(0, 0, +Codes / 3, -Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                ' Case 16 sets GDI+'s built-in arrow anchor through StartCap or EndCap instead of
                ' a custom cap.
                Case 16
                    If Def = 0 Then
                        Pen.StartCap = Drawing2D.LineCap.ArrowAnchor
                    Else
                        Pen.EndCap = Drawing2D.LineCap.ArrowAnchor
                    End If
                Case 17
                    ' Cases 17 to 20 use a filled AdjustableArrowCap (the True argument) with
                    ' equal width and height of 3, 4.5, 6 and 7.5.
                    Using AAC As New Drawing2D.AdjustableArrowCap(3, 3, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using

                Case 18
                    Using AAC As New Drawing2D.AdjustableArrowCap(9 / 2, 9 / 2, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using
                Case 19
                    Using AAC As New Drawing2D.AdjustableArrowCap(6, 6, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using
                Case 20
                    Using AAC As New Drawing2D.AdjustableArrowCap(15 / 2, 15 / 2, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using
                Case 21
                    ' Cases 21 to 25 make the head narrower than it is long, with width Codes /
                    ' 1.5. Codes 6 gives width 4 and height 6, and Codes 2 gives about 1.33 by 2.
                    Codes = 2
                    Using AAC As New Drawing2D.AdjustableArrowCap(Codes / 1.5, Codes, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using

                Case 22
                    Codes = 3
                    Using AAC As New Drawing2D.AdjustableArrowCap(Codes / 1.5, Codes, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using
                Case 23
                    Codes = 9.0# / 2.0#
                    Using AAC As New Drawing2D.AdjustableArrowCap(Codes / 1.5, Codes, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using

                Case 24
                    Codes = 6
                    Using AAC As New Drawing2D.AdjustableArrowCap(Codes / 1.5, Codes, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using
                Case 25
                    Codes = 15.0 / 2.0
                    Using AAC As New Drawing2D.AdjustableArrowCap(Codes / 1.5, Codes, True)
                        If Def = 0 Then
                            Pen.CustomStartCap = AAC
                        Else
                            Pen.CustomEndCap = AAC
                        End If
                    End Using
                Case 26
                    ' Cases 26 to 30 draw two strokes along the x axis from the tip: a bar across
                    ' the line end with a total length of 2 × Codes, for example 3 when Codes is
                    ' 1.5.
                    Codes = 3.0 / 2.0
                    EndFig.AddLine(0, 0, -Codes, 0)
                    EndFig.AddLine(0, 0, +Codes, 0)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 27
                    Codes = 3
                    EndFig.AddLine(0, 0, -Codes, 0)
                    EndFig.AddLine(0, 0, +Codes, 0)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 28
                    Codes = 9.0# / 2.0#
                    EndFig.AddLine(0, 0, -Codes, 0)
                    EndFig.AddLine(0, 0, +Codes, 0)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 29
                    Codes = 6
                    EndFig.AddLine(0, 0, -Codes, 0)
                    EndFig.AddLine(0, 0, +Codes, 0)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 30
                    Codes = 15.0 / 2.0
                    EndFig.AddLine(0, 0, -Codes, 0)
                    EndFig.AddLine(0, 0, +Codes, 0)

                    Using CustomCap = New Drawing2D.CustomLineCap(Nothing, EndFig)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 31
                    If Def = 0 Then
                        ' Case 31 uses the built-in square anchor.
                        Pen.StartCap = Drawing2D.LineCap.SquareAnchor
                    Else
                        Pen.EndCap = Drawing2D.LineCap.SquareAnchor
                    End If
                Case 32
                    ' Cases 32 to 35 draw a square of side Codes centred on the line end. Codes 3
                    ' gives the rectangle at (-1.5, -1.5), size 3 by 3.
                    Dim Rectangle As RectangleF
                    Codes = 3
                    Rectangle = New RectangleF(-Codes / 2, -Codes / 2, Codes, Codes)
                    EndFig.AddRectangle(Rectangle)

                    ' Here the path goes in as the fill path and the stroke path is Nothing, so
                    ' the square is solid rather than outlined.
                    Using CustomCap = New Drawing2D.CustomLineCap(EndFig, Nothing)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 33
                    Dim Rectangle As RectangleF
                    Codes = 9.0# / 2.0#
                    Rectangle = New RectangleF(-Codes / 2, -Codes / 2, Codes, Codes)
                    EndFig.AddRectangle(Rectangle)

                    Using CustomCap = New Drawing2D.CustomLineCap(EndFig, Nothing)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 34
                    Dim Rectangle As RectangleF
                    Codes = 6
                    Rectangle = New RectangleF(-Codes / 2, -Codes / 2, Codes, Codes)
                    EndFig.AddRectangle(Rectangle)

                    Using CustomCap = New Drawing2D.CustomLineCap(EndFig, Nothing)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 35
                    Dim Rectangle As RectangleF
                    Codes = 15.0 / 2.0
                    Rectangle = New RectangleF(-Codes / 2, -Codes / 2, Codes, Codes)
                    EndFig.AddRectangle(Rectangle)

                    Using CustomCap = New Drawing2D.CustomLineCap(EndFig, Nothing)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 36
                    If Def = 0 Then
                        ' Case 36 uses the built-in round anchor.
                        Pen.StartCap = Drawing2D.LineCap.RoundAnchor
                    Else
                        Pen.EndCap = Drawing2D.LineCap.RoundAnchor
                    End If


                Case 37
                    ' Cases 37 to 40 draw a filled circle centred on the line end, with diameter
                    ' Codes of 3, 4.5, 6 or 7.5.
                    Codes = 3
                    EndFig.AddEllipse(-Codes / 2, -Codes / 2, Codes, Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(EndFig, Nothing)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 38
                    Codes = 9.0# / 2.0#
                    EndFig.AddEllipse(-Codes / 2, -Codes / 2, Codes, Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(EndFig, Nothing)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using
                Case 39
                    Codes = 6
                    EndFig.AddEllipse(-Codes / 2, -Codes / 2, Codes, Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(EndFig, Nothing)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

                Case 40
                    Codes = 15.0 / 2.0
                    EndFig.AddEllipse(-Codes / 2, -Codes / 2, Codes, Codes)

                    Using CustomCap = New Drawing2D.CustomLineCap(EndFig, Nothing)
                        If Def = 0 Then
                            Pen.CustomStartCap = CustomCap
                        Else
                            Pen.CustomEndCap = CustomCap
                        End If
                    End Using

            End Select

        End Using

    End Sub

    ''' <summary>
    ''' Replaces the PictureBox image with a new bitmap sized to the box and framed in Color and
    ''' Thickness. A Thickness of 0 or less gives an unframed bitmap, which clears any earlier
    ''' drawing. The ByRef parameters are never reassigned.
    ''' </summary>
    Public Sub DrawPictureBorder(ByRef Color As Color, ByRef Thickness As Integer, ByRef PBox As PictureBox)
        Dim ImageArea As Bitmap, HF As Integer, VF As Integer

        HF = PBox.Width
        VF = PBox.Height
        ' A box with zero width or height makes the Bitmap constructor throw an ArgumentException,
        ' so the box needs a visible size.
        ImageArea = New Bitmap(HF, VF)
        If Thickness > 0 Then
            Using GR As Graphics = Graphics.FromImage(ImageArea)
                Using Pen As Pen = New Pen(Color, Thickness)
                    ' Subtracting 1 keeps the right and bottom edges of the frame inside the
                    ' bitmap.
                    Call GR.DrawRectangle(Pen, 0, 0, HF - 1, VF - 1)
                End Using
            End Using
        End If
        ' The old image is kept aside and disposed only after the box holds its replacement, so
        ' the box never points at a disposed image.
        Dim OldImage As Image = PBox.Image
        PBox.Image = ImageArea
        If OldImage IsNot Nothing Then OldImage.Dispose()
    End Sub

    ''' <summary>
    ''' Returns a symbol's horizontal size. For a character symbol this is the measured width of its
    ''' text, and for any other shape it is the diameter, Radius × 2. A character symbol with empty
    ''' text gives 0.
    ''' </summary>
    Public Function MeasureSymbolSize(ByVal Symbol As SymbolStructure, ByVal Graph As Graphics) As Single

        Dim FontHeight As Single, W As Single, H As Single, FontSize As Decimal, TextLine As TextLineStructure

        With Symbol
            ' Shape.Value -999 marks a character symbol, whose Text is measured in FontName.
            If .Shape.Value = -999 Then 'Character
                If .Shape.Text.Length > 0 Then

                    ' The font size scales with Radius relative to ReportSettings.DefaultRadius.
                    ' At the default radius it is 9, and at twice that radius it is 18. A result
                    ' of 0, for example Radius 0, falls back to 9.
                    FontSize = CDec(9 * .Radius / ReportSettings.DefaultRadius)
                    If FontSize = 0 Then FontSize = 9

                    If .PcntSize > 0 Then
                        FontHeight = .Radius * .PcntSize * 0.034
                        ' PcntSize acts as a percentage of the font size: 9 with PcntSize 150
                        ' gives 13.5.
                        FontSize = CDec(CSng(FontSize) * .PcntSize * 0.01)
                    Else
                        FontHeight = .Radius * 2
                    End If
                    If FontHeight <= 0 Then FontHeight = 1

                    ' InitializeText is called before the assignments below, so the font name,
                    ' size and text set next are the values that get measured.
                    TextLine.InitializeText()
                    TextLine.Font.FontName = .Shape.FontName
                    TextLine.Font.Size = FontSize
                    TextLine.Text = .Shape.Text
                    ' MeasureText returns the width and height through W and H using Graph, and
                    ' only W becomes the result.
                    Call TextMeasurer.MeasureText(TextLine, W, H, Graph)
                    MeasureSymbolSize = W
                Else
                    MeasureSymbolSize = 0
                End If
            Else
                ' For other shapes the size is the diameter: Radius 4 gives 8.
                MeasureSymbolSize = .Radius * 2
            End If
        End With
    End Function
    ''' <summary>
    ''' Overwrites each listed field of ErrorBarLine with a fixed default. Only ShowErrorBars comes
    ''' from the caller, and the entry is marked active with Version 0.
    ''' </summary>
    Public Sub ResetErrorBarDefaults(ByVal ShowErrorBars As Integer, ByRef ErrorBarLine As ScatErrorBarStructure)
        With ErrorBarLine
            .Version = 0
            .Active = 1

            .ShowErrorBars = ShowErrorBars
            ' The bar's line style and its end decorations are rebuilt here, before the scalar
            ' settings below.
            .Line.Line.InitGroups(BRAVATRO.Enums._ObjectNumType.Group, BRAVATRO.Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
            .Line.LineAddEnds.DefaultScatterRange(0)
            .Direction = 2
            .CenterType = 0
            .RawDataLoc = 0
            .ErrorBarType = 1
            .ErrorBarTypeMedian = 1
            ' A multiplier of 1.0 leaves bar lengths unscaled by this setting.
            .Multiplier = 1.0
            ' CILevel is stored as the text "95", not as a number, and the percentile bounds
            ' default to 25 and 75.
            .CILevel = "95"
            .PercentileLow = 25
            .PercentileHigh = 75
            .ShowCrossBars = 1
            ' A crossbar percent width of 100 is the full width.
            .CrossbarPercentWidth = 100
        End With
    End Sub
End Module
End Namespace

' Builds small preview bitmaps that show fill, gradient and line styles on split buttons and
' picture boxes. The selection routines take an Item number that picks a preset from one of three
' rows of a table in Tolerances, with the row's start subtracted, and put it into the caller's
' structure. Most of them then pass that structure to ColorConversion before drawing. Item -1
' repopulates the button's choices instead, and 0 or an out-of-range number leaves the style as it
' is but still redraws. Fill and gradient previews are drawn by RenderFillPreview through
' CreateFillBrush; line previews draw one horizontal segment with a pen set up from the chosen
' line style.
Namespace Charting
Partial Module ChartHelpers
    ''' <summary>
    ''' Item picks the preset: 1–70 read Row1(Item), 71–90 read Row2(Item - 70) and 91–110 read
    ''' Row3(Item - 90), so Item 75 gives Row2(5). NewFill is ByRef, so the caller receives the
    ''' chosen preset. The preview is redrawn after every branch, including -1 and 0.
    ''' </summary>
    Sub ApplyFillStyle(ByVal Index As Integer, ByVal Item As Integer, ByRef frmButton As RENLEVO1.SplitButton, ByRef NewFill As ChartStructures.FillStructure)
        Dim Size, Size2 As Integer
        Select Case Item
            Case -1
                PopulateSplitButton(0, frmButton)
            Case 0
            Case 1 To 70
                NewFill = CType(Tolerances.ButtonLayoutCounts.Row1(Item).Clone, ChartStructures.FillStructure)
                ColorConversion.PushFill(NewFill)
            Case 71 To 90
                NewFill = CType(Tolerances.ButtonLayoutCounts.Row2(Item - 70).Clone, ChartStructures.FillStructure)
                ColorConversion.PushFill(NewFill)
            Case 91 To 110
                NewFill = CType(Tolerances.ButtonLayoutCounts.Row3(Item - 90).Clone, ChartStructures.FillStructure)
                ColorConversion.PushFill(NewFill)
        End Select
        ' The preview is square, with its side being the button height less a DPI-scaled 14
        ' pixels; for a 40-pixel button where ScaleHeight(14) returns 14, it is 26 by 26.
        Size = frmButton.Height - DpiScaler.ScaleHeight(14)
        Size2 = Size
        NewFill.Bounds.Height = Size
        NewFill.Bounds.Width = Size2
        ' RenderFillPreview replaces frmButton.Image through its ByRef argument with a newly drawn
        ' bitmap.
        RenderFillPreview(1, Size, Size2, System.Drawing.Color.LightGray, NewFill, frmButton.Image)
    End Sub
    ''' <summary>
    ''' Gradient presets use their own ranges: 1–30 read Row1(Item), 31–50 read Row2(Item - 30) and
    ''' 51–70 read Row3(Item - 50). The gradient is wrapped in a local fill so that it can go
    ''' through the same preview renderer as solid fills.
    ''' </summary>
    Sub ApplyGradientStyle(ByVal Index As Integer, ByVal Item As Integer, ByRef frmButton As RENLEVO1.SplitButton, ByRef NewGradient As ChartStructures.GradientStructure)
        Dim Size, Size2 As Integer
        Dim Bmp1 As ChartStructures.FillStructure
        Select Case Item
            Case -1
                PopulateSplitButton(0, frmButton)
            Case 0
            Case 1 To 30
                NewGradient = CType(Tolerances.GradientSet.Row1(Item).Clone, ChartStructures.GradientStructure)
                ColorConversion.InsertGradient(NewGradient)
            Case 31 To 50
                NewGradient = CType(Tolerances.GradientSet.Row2(Item - 30).Clone, ChartStructures.GradientStructure)
                ColorConversion.InsertGradient(NewGradient)
            Case 51 To 70
                NewGradient = CType(Tolerances.GradientSet.Row3(Item - 50).Clone, ChartStructures.GradientStructure)
                ColorConversion.InsertGradient(NewGradient)
        End Select
        Size = frmButton.Height - DpiScaler.ScaleHeight(14)
        Size2 = Size
        Bmp1.Bounds.Height = Size
        Bmp1.Bounds.Width = Size2
        ' Only the brush type, gradient type and gradient are set on the local fill; all its other
        ' fields keep their default values. A BrushType of 2 sends it down the brush-filled branch
        ' of RenderFillPreview rather than the text-label branch.
        With Bmp1
            .BrushType = 2
            .GradientType = 0
            .Gradient = CType(NewGradient.Clone, ChartStructures.GradientStructure)
        End With
        RenderFillPreview(1, Size, Size2, System.Drawing.Color.LightGray, Bmp1, frmButton.Image)
    End Sub
    ''' <summary>
    ''' Draws a Widths by Heights bitmap and hands it back through ShapeImage. A shape with
    ''' BrushType 0 is shown as a white box labelled "Fill" and "Line". Any other brush type is
    ''' filled with the brush that CreateFillBrush builds for the shape. A frame in FrameColor is
    ''' then drawn around either kind.
    ''' </summary>
    Sub RenderFillPreview(ByVal Index As Integer, ByVal Heights As Integer, ByVal Widths As Integer, ByVal FrameColor As Color, ByVal Shape As ChartStructures.FillStructure, ByRef ShapeImage As Image)
        Dim Font As System.Drawing.Font
        Dim Y As Single
        Dim Offset, Offset2 As Single
        ' The bounds are two pixels smaller than the bitmap so the one-pixel frame drawn from 0,0
        ' to Width,Height stays inside it. A 26 by 26 bitmap gets 24 by 24 bounds, and its frame
        ' covers pixels 0 to 24.
        Shape.Bounds.Height = Heights - 2
        Shape.Bounds.Width = Widths - 2
        Dim BMP As New Bitmap(Widths, Heights)
        Dim Brush As Brush
        Dim PenA As Pen
        Dim FONTSIZE As Single
        Using g As Graphics = Graphics.FromImage(BMP)
            With Shape
                .IsColorBar = False
                ' The brush is created before the branch, even though the BrushType 0 branch never
                ' uses it, and it is disposed after the frame is drawn.
                CreateFillBrush(Index, Shape, 0, Brush)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Select Case .BrushType
                    Case 0
                        ' Both cases set the same values, so the text layout depends only on the
                        ' bounds height. For bounds height 24: Y = 2.4, Offset = 24/3.5 + 3 ≈ 9.86
                        ' and Offset2 ≈ 0.86. The "Fill" label sits above the "Line" label, nine
                        ' pixels apart.
                        Select Case Heights
                            Case 22, 25
                                Y = Shape.Bounds.Height / 10
                                Offset = CSng(Shape.Bounds.Height / 3.5 + 3)
                                Offset2 = Offset - 9
                                FONTSIZE = 6
                            Case Else
                                Y = Shape.Bounds.Height / 10
                                Offset = CSng(Shape.Bounds.Height / 3.5 + 3)
                                Offset2 = Offset - 9
                                FONTSIZE = 6
                        End Select
                        g.FillRectangle(Brushes.White, Shape.Bounds)
                        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                        Font = New System.Drawing.Font("TAHOMA", FONTSIZE)
                        g.DrawString("Fill", Font, Brushes.Black, Y, Offset2)
                        g.DrawString("Line", Font, Brushes.Black, Y, Offset)
                        Font.Dispose()
                    Case Else
                        g.FillRectangle(Brush, Shape.Bounds)
                End Select
                PenA = New Pen(FrameColor, 1)
                With g
                    Using PenA
                        .DrawRectangle(PenA, 0, 0, Shape.Bounds.Width, Shape.Bounds.Height)
                    End Using
                End With
                Brush.Dispose()
            End With
        End Using
        ' The new bitmap replaces whatever image the caller's reference held before.
        ShapeImage = BMP
    End Sub
    ''' <summary>
    ''' Renders a square preview into a PictureBox whose side is the box height less one. Shape is
    ''' ByRef, so the caller keeps the changes made here: the new bounds, IsColorBar cleared, and a
    ''' gradient with N = 0 initialised to black. BorderSize and Forecolor control an optional outer
    ''' border.
    ''' </summary>
    Sub RenderGradientBar(ByVal Index As Integer, ByRef Forecolor As System.Drawing.Color, ByRef BorderSize As Integer, ByRef PictureBox As PictureBox, ByRef Shape As ChartStructures.FillStructure, ByVal FLAG As Integer)
        Dim Size, Size2 As Integer
        Dim bmp As Bitmap
        Dim Offset, Offset2, Offset3, X As Single
        Dim Font As System.Drawing.Font
        Dim L As Integer
        Dim Brush As Brush
        Size = PictureBox.Height - 1
        Size2 = Size
        Shape.Bounds.Height = Size
        Shape.Bounds.Width = Size2
        bmp = New Bitmap(Size2, Size)
        Using g As Graphics = Graphics.FromImage(bmp)
            If Shape.Gradient.N = 0 Then
                Shape.Gradient.Initialize(Color.Black)
            End If
            Shape.IsColorBar = False
            If Shape.BrushType = 0 Then
                ' A 90-pixel bar gets a fixed layout with Tahoma at size 10: Offset = 90/4.3 + 10
                ' ≈ 30.93, Offset2 = 20 and Offset3 = 41. Other sizes scale from the height with
                ' size 8 text; for 50, Offset = 8, Offset2 ≈ 5.29 and Offset3 ≈ 20.29.
                Select Case Size
                    Case 90
                        Offset = CSng(Shape.Bounds.Height / 4.3 + 10)
                        Offset2 = Shape.Bounds.Height / 3 - 10
                        Offset3 = Offset2 + 21
                        X = 10
                    Case Else
                        Offset = Shape.Bounds.Height / 10 + 3
                        Offset2 = CSng(Shape.Bounds.Height / 3.5 - 10 + 1)
                        Offset3 = Offset2 + 15
                        X = 8
                End Select
                g.FillRectangle(Brushes.White, Shape.Bounds)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                Font = New System.Drawing.Font("TAHOMA", X)
                g.DrawString("Fill", Font, Brushes.Black, Offset, Offset2)
                g.DrawString("Line", Font, Brushes.Black, Offset, Offset3)
                Font.Dispose()
            Else
                ' CenterFlag is forced to 1 only while the brush is built and is then restored.
                ' The stored shape keeps its own value even though the preview brush is always
                ' built with 1.
                L = Shape.CenterFlag
                Shape.CenterFlag = 1
                CreateFillBrush(Index, Shape, 0, Brush)
                Shape.CenterFlag = L
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.FillRectangle(Brush, Shape.Bounds)
                Brush.Dispose()
            End If
            ' The border ends at Size - 1 so its right and bottom edges fall on the last pixel row
            ' and column rather than outside the bitmap.
            If BorderSize > 0 Then
                Using BorderPen As New Pen(Forecolor, BorderSize)
                    g.DrawRectangle(BorderPen, 0, 0, Size2 - 1, Size - 1)
                End Using
            End If
            ' The bitmap is assigned before the Using block disposes the Graphics; only the
            ' drawing surface is released, and the image stays with the PictureBox.
            PictureBox.Image = bmp
        End Using
    End Sub
    ''' <summary>
    ''' Configures a pen through LineRenderer from the line groups together with the symbol groups,
    ''' then draws a single horizontal stroke on a bitmap two pixels smaller than the button. Any
    ''' exception is swallowed, and the button then keeps its previous image.
    ''' </summary>
    Sub DrawLineSample(ByVal NewLineGroups As ChartStructures.LineGroupsStructure, ByRef frmButton As RENLEVO1.SplitButton, ByRef SymbolGroups As ChartStructures.SymbolGroupsStructure)

        Dim Bmp As Bitmap
        Dim g As Graphics
        Dim LinePoints As ChartStructures.LinePointsStructure
        Dim Grp As New Integer
        Dim P As New Pen(Color.Black)
        frmButton.ImageAlign = ContentAlignment.MiddleLeft
        Try
            Grp = 1
            ' The stroke runs from x = 5 to the width less 31 at the vertical centre less one. For
            ' a 100 by 24 button it goes from (5, 11) to (69, 11), leaving the right side of the
            ' button clear. BX1..BY2 pass the full button rectangle as the bounding box.
            LinePoints.X1 = 5
            LinePoints.Y1 = CSng(frmButton.Height / 2 - 1)
            LinePoints.X2 = frmButton.Width - LinePoints.X1 - 26
            LinePoints.Y2 = LinePoints.Y1
            LinePoints.BX1 = 0
            LinePoints.BY1 = 0
            LinePoints.BX2 = CInt(frmButton.Width)
            LinePoints.BY2 = CInt(frmButton.Height)
            ' DrawStyledLine works on the pen P, and that same pen draws the stroke below, so the
            ' style it applies is what the preview shows.
            LineRenderer.DrawStyledLine(0, LineRenderer.GetLineFormat(NewLineGroups, SymbolGroups), LinePoints, P)
            Bmp = New Bitmap(frmButton.Width - 2, frmButton.Height - 2)
            g = Graphics.FromImage(Bmp)
            With g
                Using (g)
                    .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    .DrawLine(P, LinePoints.X1, LinePoints.Y1, LinePoints.X2, LinePoints.Y1)
                End Using
            End With
            frmButton.Image = Bmp
            P.Dispose()
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Same drawing as the overload above, except the format comes from the line groups alone, with
    ''' no symbol groups.
    ''' </summary>
    Sub DrawLineSample(ByVal NewLineGroups As ChartStructures.LineGroupsStructure, ByRef frmButton As RENLEVO1.SplitButton)

        Dim Bmp As Bitmap
        Dim g As Graphics
        Dim LinePoints As ChartStructures.LinePointsStructure
        Dim Grp As New Integer
        Dim P As New Pen(Color.Black)
        frmButton.ImageAlign = ContentAlignment.MiddleLeft
        Try
            Grp = 1
            LinePoints.X1 = 5
            LinePoints.Y1 = CSng(frmButton.Height / 2 - 1)
            LinePoints.X2 = frmButton.Width - LinePoints.X1 - 26
            LinePoints.Y2 = LinePoints.Y1
            LinePoints.BX1 = 0
            LinePoints.BY1 = 0
            LinePoints.BX2 = CInt(frmButton.Width)
            LinePoints.BY2 = CInt(frmButton.Height)
            LineRenderer.DrawStyledLine(0, LineRenderer.GetLineFormat(NewLineGroups), LinePoints, P)
            Bmp = New Bitmap(frmButton.Width - 2, frmButton.Height - 2)
            g = Graphics.FromImage(Bmp)
            With g
                Using (g)
                    .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    .DrawLine(P, LinePoints.X1, LinePoints.Y1, LinePoints.X2, LinePoints.Y1)
                End Using
            End With
            frmButton.Image = Bmp
            P.Dispose()
        Catch
        End Try

    End Sub
   
    ''' <summary>
    ''' Item selects a line preset for the current group slot NewLineGroups.Grp: 1–120 read
    ''' Row1(Item), 121–140 read Row2(Item - 120) and 141–160 read Row3(Item - 140). Item -1 calls
    ''' LoadModeButtons instead. The line starts at x = 7 here rather than 5.
    ''' </summary>
    Sub DrawLineSample(ByVal Item As Integer, ByRef frmButton As RENLEVO1.SplitButton, ByVal NewLineGroups As ChartStructures.LineGroupsStructure)
        Dim Bmp As Bitmap
        Dim g As Graphics
        Dim LinePoints As ChartStructures.LinePointsStructure
        Dim Grp As New Integer
        ' The pen starts as Nothing and is obtained from LayoutArrowBounds. If anything in the Try
        ' block throws, the Catch swallows it and the button's image is not replaced.
        Dim P As Pen = Nothing
        frmButton.ImageAlign = ContentAlignment.MiddleLeft
        Select Case Item
            Case -1
                LoadModeButtons(0, frmButton)
            Case 0
            Case 1 To 120
                NewLineGroups.Group(NewLineGroups.Grp) = CType(Tolerances.ChartOptions.Row1(Item).Clone, ChartStructures.LineStructure)
                ColorConversion.InsertLineGroup(NewLineGroups)
            Case 121 To 140
                NewLineGroups.Group(NewLineGroups.Grp) = CType(Tolerances.ChartOptions.Row2(Item - 120).Clone, ChartStructures.LineStructure)
                ColorConversion.InsertLineGroup(NewLineGroups)
            Case 141 To 160
                NewLineGroups.Group(NewLineGroups.Grp) = CType(Tolerances.ChartOptions.Row3(Item - 140).Clone, ChartStructures.LineStructure)
                ColorConversion.InsertLineGroup(NewLineGroups)
        End Select
        Try
                Grp = 1
                LinePoints.X1 = 7
                LinePoints.Y1 = CSng(frmButton.Height / 2 - 1)
                LinePoints.X2 = frmButton.Width - LinePoints.X1 - 26
                LinePoints.Y2 = LinePoints.Y1
                LinePoints.BX1 = 0
                LinePoints.BY1 = 0
                LinePoints.BX2 = CInt(frmButton.Width)
                LinePoints.BY2 = CInt(frmButton.Height)
                LayoutArrowBounds(0, NewLineGroups, LinePoints, P)
                ' The pen takes the width, begin and end arrow caps (0 and 1) and dash pattern of
                ' the selected group's style, so the preview matches the chosen preset.
                With NewLineGroups.Group(NewLineGroups.Grp)
                    P.Width = .Style.Width
                    ApplyArrowCap(0, .Style.BeginArrow, P)
                    ApplyArrowCap(1, .Style.EndArrow, P)
                    ApplyDashPattern(.Style.Pattern.PatternChoice, P)
                End With
                Bmp = New Bitmap(frmButton.Width - 2, frmButton.Height - 2)
                g = Graphics.FromImage(Bmp)
                With g
                    Using (g)
                        .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        .DrawLine(P, LinePoints.X1, LinePoints.Y1, LinePoints.X2, LinePoints.Y1)
                    End Using
                End With
                frmButton.Image = Bmp
                P.Dispose()
            Catch
        End Try
    End Sub
    ''' <summary>
    ''' Works like the three-argument overload, except that Index is first stored as the group slot.
    ''' The chosen preset is therefore written into, and drawn from, Group(Index).
    ''' </summary>
    Sub DrawLineSample(ByVal Index As Integer, ByVal Item As Integer, ByRef frmButton As RENLEVO1.SplitButton, ByVal NewLineGroups As ChartStructures.LineGroupsStructure)
        Dim Bmp As Bitmap
        Dim g As Graphics
        Dim LinePoints As ChartStructures.LinePointsStructure
        Dim Grp As New Integer
        Dim P As Pen = Nothing
        frmButton.ImageAlign = ContentAlignment.MiddleLeft
        NewLineGroups.Grp = Index
        Select Case Item
            Case -1
                LoadModeButtons(0, frmButton)
            Case 0
            Case 1 To 120
                NewLineGroups.Group(NewLineGroups.Grp) = CType(Tolerances.ChartOptions.Row1(Item).Clone, ChartStructures.LineStructure)
                ColorConversion.InsertLineGroup(NewLineGroups)
            Case 121 To 140
                NewLineGroups.Group(NewLineGroups.Grp) = CType(Tolerances.ChartOptions.Row2(Item - 120).Clone, ChartStructures.LineStructure)
                ColorConversion.InsertLineGroup(NewLineGroups)
            Case 141 To 160
                NewLineGroups.Group(NewLineGroups.Grp) = CType(Tolerances.ChartOptions.Row3(Item - 140).Clone, ChartStructures.LineStructure)
                ColorConversion.InsertLineGroup(NewLineGroups)
        End Select
        Try
            Grp = 1
            LinePoints.X1 = 7
            LinePoints.Y1 = CSng(frmButton.Height / 2 - 1)
            LinePoints.X2 = frmButton.Width - LinePoints.X1 - 26
            LinePoints.Y2 = LinePoints.Y1
            LinePoints.BX1 = 0
            LinePoints.BY1 = 0
            LinePoints.BX2 = CInt(frmButton.Width)
            LinePoints.BY2 = CInt(frmButton.Height)
            LayoutArrowBounds(0, NewLineGroups, LinePoints, P)
            With NewLineGroups.Group(NewLineGroups.Grp)
                P.Width = .Style.Width
                ApplyArrowCap(0, .Style.BeginArrow, P)
                ApplyArrowCap(1, .Style.EndArrow, P)
                ApplyDashPattern(.Style.Pattern.PatternChoice, P)
            End With
            Bmp = New Bitmap(frmButton.Width - 2, frmButton.Height - 2)
            g = Graphics.FromImage(Bmp)
            With g
                Using (g)
                    .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    .DrawLine(P, LinePoints.X1, LinePoints.Y1, LinePoints.X2, LinePoints.Y1)
                End Using
            End With
            frmButton.Image = Bmp
            P.Dispose()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Grid-line variant that draws its presets only from GridOptions.Row1, for Item 1–130, and
    ''' does not pass the result to ColorConversion. Item -1 calls LoadVariantButtons, and every
    ''' other number simply redraws the current group's style.
    ''' </summary>
    Sub ApplyLineStyle(ByVal Item As Integer, ByRef frmButton As RENLEVO1.SplitButton, ByVal NewLineGroups As ChartStructures.LineGroupsStructure)
        Dim Bmp As Bitmap
        Dim g As Graphics
        Dim LinePoints As ChartStructures.LinePointsStructure
        Dim Grp As New Integer
        Dim P As Pen = Nothing
        frmButton.ImageAlign = ContentAlignment.MiddleLeft
        Select Case Item
            Case -1
                LoadVariantButtons(0, frmButton)
            Case 0
            Case 1 To 130
                NewLineGroups.Group(NewLineGroups.Grp) = CType(Tolerances.GridOptions.Row1(Item).Clone, ChartStructures.LineStructure)
        End Select
        Try
            Grp = 1
            LinePoints.X1 = 7
            LinePoints.Y1 = CSng(frmButton.Height / 2 - 1)
            LinePoints.X2 = frmButton.Width - LinePoints.X1 - 26
            LinePoints.Y2 = LinePoints.Y1
            LinePoints.BX1 = 0
            LinePoints.BY1 = 0
            LinePoints.BX2 = CInt(frmButton.Width)
            LinePoints.BY2 = CInt(frmButton.Height)
            ' As in the DrawLineSample overloads, the pen comes from LayoutArrowBounds, and any
            ' failure up to the final assignment leaves the button's old image in place.
            LayoutArrowBounds(0, NewLineGroups, LinePoints, P)
            With NewLineGroups.Group(NewLineGroups.Grp)
                P.Width = .Style.Width
                ApplyArrowCap(0, .Style.BeginArrow, P)
                ApplyArrowCap(1, .Style.EndArrow, P)
                ApplyDashPattern(.Style.Pattern.PatternChoice, P)
            End With
            Bmp = New Bitmap(frmButton.Width - 2, frmButton.Height - 2)
            g = Graphics.FromImage(Bmp)
            With g
                Using (g)
                    .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    .DrawLine(P, LinePoints.X1, LinePoints.Y1, LinePoints.X2, LinePoints.Y1)
                End Using
            End With
            frmButton.Image = Bmp
            P.Dispose()
        Catch
        End Try
    End Sub
End Module
End Namespace

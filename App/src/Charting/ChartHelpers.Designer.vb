Imports RENLEVO1

Namespace Charting
Partial Module ChartHelpers


    Sub LayoutArrowBounds(ByVal direction As Integer, ByRef lineGroups As ChartStructures.LineGroupsStructure, ByRef points As ChartStructures.LinePointsStructure, ByRef linePen As Pen)

        Dim n_aa_cas_t As GeometryUtil.PenCapAdjStructure
        Dim m_aa_cas_t As GeometryUtil.PenCapAdjStructure, og_aa_cas_t As GeometryUtil.PenCapAdjStructure
        Dim AR As ChartStructures.FillStructure
        Dim ps As System.Drawing.Brush
        Dim r2 As Integer

        r2 = lineGroups.Grp

        AR = lineGroups.Group(r2).Fill.Clone

        Dim x, y As Single
        x = Math.Abs(points.BY1 - points.BY2)
        y = Math.Abs(points.BX1 - points.BX2)

        If lineGroups.Group(r2).Style.Width = 1 Then
            If lineGroups.Group(r2).Style.BeginArrow = 0 Then
                If lineGroups.Group(r2).Style.EndArrow = 0 Then
                    AR.LineWidth = 1
                End If
            End If
        End If

        Select Case direction
            Case 0
                'draw background for gradient part 1
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.BeginArrow, m_aa_cas_t, lineGroups.Group(r2).Style.Width)
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.EndArrow, og_aa_cas_t, lineGroups.Group(r2).Style.Width)
                If m_aa_cas_t.CapWidth >= og_aa_cas_t.CapWidth Then
                    n_aa_cas_t = m_aa_cas_t.Clone
                Else
                    n_aa_cas_t = og_aa_cas_t.Clone
                End If
                x = GeometryUtil.GetCapScale(n_aa_cas_t.LCType, lineGroups.Group(r2).Style.Width)
                AR.Bounds.X = (MathHelper.Minimum(points.X1, points.X2) - (m_aa_cas_t.CapLength * x)) - 0.5
                AR.Bounds.Width = Math.Abs(points.X2 - points.X1) + ((m_aa_cas_t.CapLength + og_aa_cas_t.CapLength) * x) + 1
                If n_aa_cas_t.CapWidth = 0 Then
                    AR.Bounds.Y = (MathHelper.Minimum(points.Y1, points.Y2) - x / 2) - 0.5
                    AR.Bounds.Height = x + 1
                Else
                    AR.Bounds.Y = MathHelper.Minimum(points.Y1, points.Y2) - ((MathHelper.Larger(m_aa_cas_t.CapWidth, og_aa_cas_t.CapWidth) / 2) * x) - 0.5
                    AR.Bounds.Height = (MathHelper.Larger(m_aa_cas_t.CapWidth, og_aa_cas_t.CapWidth) * x) + 1
                End If

            Case 5
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.BeginArrow, m_aa_cas_t, lineGroups.Group(r2).Style.Width)
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.EndArrow, og_aa_cas_t, lineGroups.Group(r2).Style.Width)
                If m_aa_cas_t.CapWidth >= og_aa_cas_t.CapWidth Then
                    n_aa_cas_t = m_aa_cas_t.Clone
                Else
                    n_aa_cas_t = og_aa_cas_t.Clone
                End If
                x = GeometryUtil.GetCapScale(n_aa_cas_t.LCType, lineGroups.Group(r2).Style.Width)
                Dim lead_cap As Single, span_cap As Single
                Call GeometryUtil.GetCapOffsets(m_aa_cas_t.CapLength, og_aa_cas_t.CapLength, lead_cap, span_cap)
                Dim vrt_lct As Single
                vrt_lct = MathHelper.Larger(m_aa_cas_t.CapWidth, og_aa_cas_t.CapWidth) / 2
                If vrt_lct <= 0 Then
                    vrt_lct = 1
                End If
                AR.Bounds.X = (MathHelper.Minimum(points.BX1, points.BX2) - (lead_cap * x)) - 0.5
                AR.Bounds.Width = Math.Abs(points.BX2 - points.BX1) + (span_cap * x) + 1
                AR.Bounds.Y = (MathHelper.Minimum(points.BY1, points.BY2) - (vrt_lct * x)) - 0.5
                AR.Bounds.Height = Math.Abs(points.BY2 - points.BY1) + (((vrt_lct) * 2) * x) + 1

            Case 1
                AR.Angle += 90
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.BeginArrow, m_aa_cas_t, lineGroups.Group(r2).Style.Width)
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.EndArrow, og_aa_cas_t, lineGroups.Group(r2).Style.Width)
                If m_aa_cas_t.CapWidth >= og_aa_cas_t.CapWidth Then
                    n_aa_cas_t = m_aa_cas_t.Clone
                Else
                    n_aa_cas_t = og_aa_cas_t.Clone
                End If
                x = GeometryUtil.GetCapScale(n_aa_cas_t.LCType, lineGroups.Group(r2).Style.Width)
                AR.Bounds.Y = (MathHelper.Minimum(points.Y1, points.Y2) - (m_aa_cas_t.CapLength * x)) - 0.5
                AR.Bounds.Height = Math.Abs(points.Y2 - points.Y1) + ((m_aa_cas_t.CapLength + og_aa_cas_t.CapLength) * x) + 1
                If n_aa_cas_t.CapWidth = 0 Then
                    AR.Bounds.X = (MathHelper.Minimum(points.X1, points.X2) - (x / 2)) - 0.5
                    AR.Bounds.Width = x + 1
                Else
                    AR.Bounds.X = MathHelper.Minimum(points.X1, points.X2) - ((MathHelper.Larger(m_aa_cas_t.CapWidth, og_aa_cas_t.CapWidth) / 2) * x) - 0.5
                    AR.Bounds.Width = (MathHelper.Larger(m_aa_cas_t.CapWidth, og_aa_cas_t.CapWidth) * x) + 1
                End If

            Case 3
                AR.Angle += 90
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.BeginArrow, m_aa_cas_t, lineGroups.Group(r2).Style.Width)
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.EndArrow, og_aa_cas_t, lineGroups.Group(r2).Style.Width)
                If m_aa_cas_t.CapWidth >= og_aa_cas_t.CapWidth Then
                    n_aa_cas_t = m_aa_cas_t.Clone
                Else
                    n_aa_cas_t = og_aa_cas_t.Clone
                End If
                x = GeometryUtil.GetCapScale(n_aa_cas_t.LCType, lineGroups.Group(r2).Style.Width)
                Dim cap_max As Single
                cap_max = MathHelper.Larger(m_aa_cas_t.CapWidth, og_aa_cas_t.CapWidth)
                If cap_max <= 0 Then
                    cap_max = 1
                End If
                AR.Bounds.Y = (MathHelper.Minimum(points.BY1, points.BY2) - (m_aa_cas_t.CapLength * x)) - 0.5
                AR.Bounds.Height = Math.Abs(points.BY2 - points.BY1) + ((m_aa_cas_t.CapLength + og_aa_cas_t.CapLength) * x) + 1
                AR.Bounds.X = (MathHelper.Minimum(points.BX1, points.BX2) - (((cap_max / 2) * x))) - 0.5
                AR.Bounds.Width = Math.Abs(points.BX2 - points.BX1) + ((cap_max) * x) + 1

            Case 2
                AR.Angle += 45
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.BeginArrow, m_aa_cas_t, lineGroups.Group(r2).Style.Width)
                Call GeometryUtil.GetPenCapAdjustment(lineGroups.Group(r2).Style.EndArrow, og_aa_cas_t, lineGroups.Group(r2).Style.Width)
                Dim diag_hght, diag_wdth As Single, diag_y, diag_x As Single
                Call GeometryUtil.GetDiagonalBounds(points.X1, points.Y1, points.X2, points.Y2, lineGroups.Group(r2).Style.Width, m_aa_cas_t, og_aa_cas_t, diag_x, diag_wdth, diag_y, diag_hght)
                If AR.BrushType = 2 And AR.GradientType <> 0 Then
                    AR.Bounds.Y = diag_y
                    AR.Bounds.Height = Math.Abs(diag_y - diag_hght)
                    AR.Bounds.X = diag_x
                    AR.Bounds.Width = Math.Abs(diag_x - diag_wdth)
                Else
                    AR.Bounds.Y = diag_y - 0.5
                    AR.Bounds.Height = Math.Abs(diag_hght - diag_y) + 1
                    AR.Bounds.X = diag_x - 0.5
                    AR.Bounds.Width = Math.Abs(diag_wdth - diag_x) + 1
                End If

        End Select

        Call CreateFillBrush(1, AR, lineGroups.Group(r2).Transparency, ps)
        With lineGroups.Group(r2)
            linePen = New Pen(ps, lineGroups.Group(r2).Style.Width)

            Call ApplyArrowCap(0, .Style.BeginArrow, linePen)
            Call ApplyArrowCap(1, .Style.EndArrow, linePen)
            Call ApplyDashPattern(.Style.Pattern.PatternChoice, linePen)
        End With
        ps.Dispose()

    End Sub

    Sub RenderLinePreview(ByVal lineStyle As Integer, ByVal isStartPoint As Boolean, ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByRef previewImage As Image)

        Dim line_pen As Pen = New Pen(Color.Black)
        Dim bmp As Bitmap = New Bitmap(imageWidth - 2, imageHeight - 2)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim y_pos, x_end, x_start As Integer

        'isStartPoint = True to determine if this is a startpoint of an arrow
        If isStartPoint = False Then
            x_end = imageWidth - 10 ' X end
            x_start = 3 ' X start
            y_pos = imageHeight / 2 - 3 ' Y pos
        Else
            x_end = imageWidth - 20 ' X end
            x_start = 10 ' X start
            y_pos = imageHeight / 2 - 1 ' Y pos
        End If

        line_pen.Width = 1

        Call ApplyArrowCap(0, lineStyle, line_pen)
        gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim begin_lne_cnt As Integer
        Select Case lineStyle
            'Handle Dynamic Dash Patterns
            Case 33, 38
                begin_lne_cnt = 4

            Case 34, 39
                begin_lne_cnt = 5

            Case 35, 40
                begin_lne_cnt = 6

            Case 20, 25
                begin_lne_cnt = 1

            Case 18, 19, 23, 24
                begin_lne_cnt = 1

            Case 16, 17, 21, 22
                begin_lne_cnt = 1

            Case Else
                begin_lne_cnt = 2

        End Select
        gr.DrawLine(line_pen, x_start + begin_lne_cnt, y_pos, x_end, y_pos)
        gr.Dispose()
        line_pen.Dispose()
        previewImage = bmp
    End Sub


    Sub RenderLineIcon(ByVal offset As Integer, ByVal lineStyle As Integer, ByRef iconImage As Image)

        Dim line_pen As Pen = New Pen(Color.Black)
        Dim bmp As Bitmap = New Bitmap(26, 24)
        Dim gr As Graphics = Graphics.FromImage(bmp)

        line_pen.Width = 1
        Call ApplyArrowCap(0, lineStyle, line_pen)
        gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim begin_lne_cnt As Integer
        Select Case lineStyle
            'Handle Dynamic Dash Patterns
            Case 33, 38
                begin_lne_cnt = 4

            Case 34, 39
                begin_lne_cnt = 5

            Case 35, 40
                begin_lne_cnt = 6


            Case 20, 25
                begin_lne_cnt = 1

            Case 18, 19, 23, 24
                begin_lne_cnt = 1

            Case 16, 17, 21, 22
                begin_lne_cnt = 1

            Case Else
                begin_lne_cnt = 2

        End Select

        gr.DrawLine(line_pen, begin_lne_cnt + offset, 11, 17 + offset, 11)
        gr.Dispose()
        line_pen.Dispose()
        iconImage = bmp
    End Sub

    Sub ApplyDropDownStyle(ByRef button As SplitButton)

        'DropDownWithText Option
        With CType(button, System.Windows.Forms.ButtonBase)
            .UseVisualStyleBackColor = True
        End With

        'DropDownWithText Option

        With button
            .DDWT.SeparatorColor = Color.FromArgb(227, 236, 251)
            .DDWT.SeparatorHeight = 1
            .DDWT.LabelBackgroundColor = Color.FromArgb(227, 236, 251)
            .DDWT.ButtonTextColor = Color.DarkBlue
            .DDWT.LabelForeColor = Color.DarkBlue
            .DDWT.LabelFont = New Font(StringTable2.GetText(261), 7.6!, FontStyle.Bold)
            .DDWT.ButtonTextFont = New Font(StringTable2.GetText(261), 7.6!, FontStyle.Bold)
            .DDWT.CustomButtonHeight = 30

        End With

    End Sub

    Sub ApplyDropDownStyle(ByRef button As DropDownButton)

        'DropDownWithText Option

        With CType(button, System.Windows.Forms.ButtonBase)
            .UseVisualStyleBackColor = True
        End With

        'DropDownWithText Option

        With button
            .DDWT.SeparatorColor = Color.FromArgb(227, 236, 251)
            .DDWT.SeparatorHeight = 1
            .DDWT.LabelBackgroundColor = Color.FromArgb(227, 236, 251)
            .DDWT.ButtonTextColor = Color.DarkBlue
            .DDWT.LabelForeColor = Color.DarkBlue
            .DDWT.LabelFont = New Font(StringTable2.GetText(261), 7.6!, FontStyle.Bold)
            .DDWT.ButtonTextFont = New Font(StringTable2.GetText(261), 7.6!, FontStyle.Bold)
            .DDWT.CustomButtonHeight = 30

        End With
    End Sub

    Sub DrawTickmark(ByVal orientation As Integer, ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByRef axisLine As ChartStructures.LineGroupsStructure, ByRef tick As ChartStructures.TickmarkStructure, ByRef bmp As Bitmap)

        Dim axis_pen As Pen
        Dim tick_line As ChartStructures.LineGroupsStructure
        Dim tick_pts As ChartStructures.LinePointsStructure
        Dim tick_pen As Pen = Nothing

        axis_pen = New Pen(Color.Black)
        tick_line = New ChartStructures.LineGroupsStructure
        tick_pts = New ChartStructures.LinePointsStructure

        Call tick_line.InitGroups(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Vertical, 1, Color.Black)
        tick_line.Grp = axisLine.Grp

        'copy line style from axis to tick mark
        If tick.FillSource = BRAVATRO.Enums._ObjectFormatSource.Axis Then
            tick_line.Group(tick_line.Grp).Fill = axisLine.Group(axisLine.Grp).Fill.Clone
            tick_line.Group(tick_line.Grp).Transparency = axisLine.Group(axisLine.Grp).Transparency
        Else
            tick_line.Group(tick_line.Grp).Fill = tick.TickFill.Clone
        End If

        'copy width
        axis_pen.Width = axisLine.Group(axisLine.Grp).Style.Width

        Using gr As Graphics = System.Drawing.Graphics.FromImage(bmp)
            With gr

                If orientation = 1 Then
                    tick_line.DisplayOrientation = 1
                    tick_line.Group(tick_line.Grp).Style.Width = tick.Width

                    tick_pts.X1 = (imageWidth / 2) - 1
                    tick_pts.Y1 = (imageHeight / 2) - (tick.Length / 2)
                    tick_pts.X2 = tick_pts.X1
                    tick_pts.Y2 = tick_pts.Y1 + tick.Length
                    tick_pts.BX1 = tick_pts.X1
                    tick_pts.BX2 = tick_pts.X2
                    tick_pts.BY1 = tick_pts.Y1
                    tick_pts.BY2 = tick_pts.Y2
                    Call LayoutArrowBounds(tick_line.DisplayOrientation, tick_line, tick_pts, tick_pen)
                    .DrawLine(tick_pen, tick_pts.X1, tick_pts.Y1, tick_pts.X2, tick_pts.Y2)
                Else
                    tick_line.DisplayOrientation = 0
                    tick_line.Group(tick_line.Grp).Style.Width = tick.Width

                    tick_pts.X1 = (imageWidth / 2) - (tick.Length / 2)
                    tick_pts.Y1 = (imageHeight / 2) - 1
                    tick_pts.X2 = tick_pts.X1 + tick.Length
                    tick_pts.Y2 = tick_pts.Y1
                    tick_pts.BX1 = tick_pts.X1
                    tick_pts.BX2 = tick_pts.X2
                    tick_pts.BY1 = tick_pts.Y1
                    tick_pts.BY2 = tick_pts.Y2
                    Call LayoutArrowBounds(tick_line.DisplayOrientation, tick_line, tick_pts, tick_pen)
                    .DrawLine(tick_pen, tick_pts.X1, tick_pts.Y1, tick_pts.X2, tick_pts.Y2)
                End If

            End With
        End Using
        axis_pen.Dispose()
        tick_pen.Dispose()
    End Sub

    Sub DrawSymbolPreview(ByRef previewBox As PictureBox, ByVal lineGroups As ChartStructures.LineGroupsStructure, ByRef symbolGroups As ChartStructures.SymbolGroupsStructure)

        Dim bmp As Bitmap
        Dim box_hgt As Single
        Dim box_wdt As Single
        Dim margin As Single
        Dim symbol_size As Integer
        Dim pts As ChartStructures.LinePointsStructure
        Dim sym_pen As Pen

        'Draw to bitmap and put in picture box for easy removal of bitmap from memory
        '*** get the width of the symbol and size symbol proportionally
        box_wdt = previewBox.Width - 2
        box_hgt = previewBox.Height - 2
        margin = box_wdt / 6

        '**** calculate symbol size ****
        symbol_size = box_wdt / 6

        '**** draw picture ****

        sym_pen = New Pen(Color.Black, MathHelper.Larger(lineGroups.Group(0).Style.Width, 1))

        bmp = New Bitmap(CInt(box_wdt), CInt(box_hgt))

        Dim plt_lm_t As Single
        Dim pre_lm_t As Single
        Dim pst_lm_t As Single
        Dim pby_lm_t As Single

        Using gr As Graphics = Graphics.FromImage(bmp)
            With gr

                .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                plt_lm_t = margin
                pre_lm_t = box_wdt - margin
                pst_lm_t = box_hgt - margin
                pby_lm_t = margin

                pts.BX1 = 0
                pts.BY1 = 0
                pts.BX2 = box_wdt
                pts.BY2 = box_hgt

                '--- draw the symbol ----

                'draw left side
                pts.X1 = plt_lm_t
                pts.X2 = plt_lm_t
                pts.Y1 = pst_lm_t
                pts.Y2 = pby_lm_t

                Call LineRenderer.DrawStyledLine(1, LineRenderer.GetLineFormat(lineGroups, symbolGroups), pts, sym_pen)

                .DrawLine(sym_pen, plt_lm_t, pst_lm_t, plt_lm_t, pby_lm_t)

                'draw bottom
                pts.X1 = plt_lm_t
                pts.X2 = pre_lm_t
                pts.Y1 = pst_lm_t
                pts.Y2 = pst_lm_t

                Call LineRenderer.DrawStyledLine(0, LineRenderer.GetLineFormat(lineGroups, symbolGroups), pts, sym_pen)

                .DrawLine(sym_pen, plt_lm_t, pst_lm_t, pre_lm_t, pst_lm_t)

                Dim ofs_dlt_t As Integer
                ofs_dlt_t = 15

                plt_lm_t = plt_lm_t + ofs_dlt_t
                pre_lm_t = pre_lm_t - ofs_dlt_t
                pst_lm_t = pst_lm_t - ofs_dlt_t
                pby_lm_t = pby_lm_t + ofs_dlt_t


                pts.X1 = plt_lm_t
                pts.X2 = pre_lm_t
                pts.Y1 = pst_lm_t
                pts.Y2 = pby_lm_t

                Call LineRenderer.DrawStyledLine(2, LineRenderer.GetLineFormat(lineGroups, symbolGroups), pts, sym_pen)

                .DrawLine(sym_pen, plt_lm_t, pst_lm_t, pre_lm_t, pby_lm_t)

            End With
        End Using

        previewBox.Image = bmp
        sym_pen.Dispose()
    End Sub

    Sub PopulateButtonPalette(ByRef button As SplitButton)

        Dim btn_wdt, btn_hgt, clr_1, clr_2, clr_3 As Integer
        Dim fill_1, fill_2, fill_3 As ChartStructures.FillStructure

        Call ApplyDropDownStyle(button)

        With button

            .DDWT.ButtonHeightInc = 7
            .DDWT.ButtonWidthInc = 7
            .DDWT.ButtonCount = 70
            .DDWT.ColumnCount = 10
            .DDWT.ButtonHeight = 26
            .DDWT.ButtonWidth = 26
            .DDWT.CustomButtonText = StringTable2.GetText(536819)
            .DDWT.LabelLayoutString = StringTable2.GetText(536848)
            .DDWT.LabelTextString = StringTable2.GetText(536859)
            .DDWT.CustomButtonHeight = 26
            .DDWT.CustomButtonImageAlign = Drawing.ContentAlignment.MiddleLeft
            .DDWT.CustomButtonPadding.All = 0

            btn_wdt = 25
            btn_hgt = btn_wdt

            For clr_1 = 1 To ReportSettings.ThemeColors.LineColorCount

                fill_1 = Tolerances.FillLists.Fills(1).Clone

                fill_1.SolidColor = Color.FromArgb(ReportSettings.ThemeColors.LineColors(clr_1))
                fill_1.BrushType = 1
                Call RenderFillPreview(0, btn_wdt, btn_hgt, Color.LightGray, fill_1, .DDWT.B(clr_1).Image)

            Next
            For clr_2 = 1 To ReportSettings.ThemeColors.LineColorCount2
                fill_2 = Tolerances.FillLists.Fills(1).Clone

                fill_2.SolidColor = Color.FromArgb(ReportSettings.ThemeColors.LineColors2(clr_2))
                fill_2.BrushType = 1
                Call RenderFillPreview(0, btn_wdt, btn_hgt, Color.LightGray, fill_2, .DDWT.B(clr_2 + ReportSettings.ThemeColors.LineColorCount).Image)
            Next
            For clr_3 = 1 To ReportSettings.ThemeColors.LineColorCount3
                fill_3 = Tolerances.FillLists.Fills(1).Clone

                fill_3.SolidColor = Color.FromArgb(ReportSettings.ThemeColors.LineColors3(clr_3))
                fill_3.BrushType = 1
                Call RenderFillPreview(0, btn_wdt, btn_hgt, Color.LightGray, fill_3, .DDWT.B(clr_3 + ReportSettings.ThemeColors.LineColorCount + ReportSettings.ThemeColors.LineColorCount2).Image)
            Next

        End With
    End Sub

End Module
End Namespace

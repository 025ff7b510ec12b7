' Opens modal dialogs for editing chart label text and formats, draws value, pie, bar, tick and
' scatter labels at pixel positions, and copies fill settings into line groups. Each edit routine
' hands a copy of the label to a default form instance, shows it modally, and keeps the form's
' result only when its Cancelled flag is False; otherwise it restores or leaves the caller's
' value. Each draw routine does nothing unless the label's Active is 1. Otherwise it measures the
' text with TextMeasurer, picks an anchor from the requested position, adds ShiftH and subtracts
' ShiftV for the current LayType, and hands the result to AxisRangeCalculator.DrawText. The two
' fill routines pick a fill source from the tickmark's FillSource and write it into one line
' group.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' Edits a pie label in TextLayoutFrm and writes the accepted or the original label back
    ''' through the ByRef pieText.
    ''' </summary>
    Friend Sub EditPieLabelText(ByVal itemIndex As Integer, ByVal seriesIndex As Integer, ByVal title As String, ByRef pieText As ChartStructures.TextPieLineStructure, ByVal formatIndex As Integer)

        ' The snapshot is taken before the dialog opens, so a cancel can put back exactly what the
        ' caller passed in.
        Dim originalText As ChartStructures.TextLineStructure = pieText.Clone()
        Dim co As BRAVATRO.TextLayoutFrm
        co = My.Forms.TextLayoutFrm

        ' FormatIndex and SeriesIndex are assigned before InitForm runs, so InitForm sees this
        ' call's values and not those from an earlier use of the form.
        co.FormatIndex = formatIndex
        co.SeriesIndex = seriesIndex
        co.InitForm()

        ' The form is scaled after InitForm and before the label is loaded into it.
        Call DpiScaler.ScaleForm _
             (My.Forms.TextLayoutFrm, False)

        ' The dialog works on a clone, which keeps the caller's pieText apart from the form while
        ' the user edits.
        co.TextLine = pieText.Clone
        co.Caption = title
        co.ItemIndex = itemIndex

        co.ShowDialog()
        ' Cancelled, not the DialogResult, decides whether the edit is kept.
        If co.Cancelled = False Then
            ' The user accepted, so the form's edited label replaces the caller's.
            pieText = co.TextLine _
                                .Clone()
        Else
            ' The user cancelled, so the caller gets a clone of the snapshot taken on entry.
            pieText = originalText _
                                .Clone()
        End If
        ' Disposing the My.Forms default instance makes the next access through My.Forms build a
        ' fresh form, so no state carries over to the next edit.
        co.Dispose()
        co = Nothing

    End Sub

    ''' <summary>
    ''' String-based overload: the format arrives as a serialized string, is parsed into a structure
    ''' for editing, and is serialized back only when the user accepts.
    ''' </summary>
    Friend Sub EditTextFormat(ByRef btn As Windows.Forms.Button, _
                              ByRef textFormat As String, _
                              ByVal title As String, _
                              Optional ByVal allowTextEdit _
                                     As Boolean = False)

    'sub allowing text change
        Dim textLine As New ChartStructures.TextLineStructure()
        ' The parsed structure is what the dialog edits, so the format string must be in the form
        ' ParseFromString accepts.
        textLine.ParseFromString(textFormat)

        Dim originalText As ChartStructures.TextLineStructure = textLine.Clone()

        ' EditMode 1 together with the AllowTextEdit flag sets this call apart from the
        ' structure-based overload, which uses EditMode 0 and does not set AllowTextEdit.
        Dim co As BRAVATRO.TextFormatFrm = My.Forms.TextFormatFrm

        co.EditMode = 1
        co.Caption = title
        co.TextLine = textLine.Clone
        co.FormatIndex = 0
        co.AllowTextEdit = allowTextEdit

        co.ShowDialog()

        ' On cancel textFormat is not assigned at all, so the caller's string stays as it was.
        If co.Cancelled = False Then
            textFormat = co.TextLine.SerializeToString
        End If
        co.Dispose()
        co = Nothing


    End Sub

    ''' <summary>
    ''' Structure-based overload: the caller's TextLineStructure is replaced through ByRef by the
    ''' accepted edit or by a clone of the entry snapshot.
    ''' </summary>
    Friend Sub EditTextFormat(ByRef btn As System.Windows.Forms.Button, _
                              ByRef textLine As ChartStructures.TextLineStructure, _
                              ByVal title As String, _
                              ByVal formatIndex As Integer)

        Dim originalText As ChartStructures.TextLineStructure = textLine.Clone()

        'show text format parameter dialog
        Dim co As BRAVATRO.TextFormatFrm = My.Forms.TextFormatFrm

        ' EditMode 0 is the mode this overload opens the form in, and formatIndex is passed
        ' through unchanged.
        co.EditMode = 0
        co.Caption = title
        co.TextLine = textLine.Clone
        co.FormatIndex = formatIndex

        co.ShowDialog()

        If co.Cancelled = False Then
            textLine = co.TextLine.Clone()
        Else
            textLine = originalText.Clone()
        End If
        co.Dispose()
        co = Nothing

    End Sub

    ''' <summary>
    ''' Same accept-or-restore pattern as the overloads above, but for pie label structures in
    ''' TextLabelFormatFrm.
    ''' </summary>
    Friend Sub EditLabelFormat(ByRef btn As System.Windows.Forms.Button, _
                               ByRef pieText As ChartStructures.TextPieLineStructure, _
                               ByVal title As String, _
                               ByVal formatIndex As Integer)

        'sub allowing text change
        Dim originalText As ChartStructures.TextPieLineStructure = pieText.Clone()
        Dim co As BRAVATRO.TextLabelFormatFrm = My.Forms.TextLabelFormatFrm

        co.EditMode = 0
        co.Caption = title
        co.TextLine = pieText.Clone
        co.FormatIndex = formatIndex

        co.ShowDialog()

        If co.Cancelled = False Then
            pieText = co.TextLine.Clone()
        Else
            pieText = originalText.Clone()
        End If
        co.Dispose()
        co = Nothing

    End Sub


    ''' <summary>
    ''' Draws a free-standing label at a data position read from the label itself and skips it when
    ''' that position falls outside the plot area.
    ''' </summary>
    Friend Sub DrawValueLabel(ByVal horizontal As Boolean, _
                              ByVal textLine As ChartStructures.TextLineStructure, _
                              ByVal vAxis As ChartStructures.AxisParmsType, _
                              ByVal hAxis As ChartStructures.AxisParmsType, _
                              ByVal meta As ChartStructures.MetaType, _
                              ByRef gr As Graphics)

        'sets text activity definitions
        If textLine.Active = 1 Then
            ' minH and maxH come from AxisLoc entries 0 and 1, and minV and maxV from entries 3
            ' and 2, so the bounds hold whichever way round each pair is stored.
            Dim minH As Single = MathHelper.MinValue(meta.AxisLoc(0), _
                                                     meta.AxisLoc(1))

            Dim maxH As Single = MathHelper.Larger(meta.AxisLoc(0), _
                                                       meta.AxisLoc(1))
            Dim minV As Single = MathHelper.MinValue(meta.AxisLoc(3), _
                                                     meta.AxisLoc(2))
            Dim maxV As Single = MathHelper.Larger(meta.AxisLoc(3), _
                                                       meta.AxisLoc(2))

            Dim locationH As Double
            Dim locationV As Double

            ' A numeric location is converted through the axis scale and log base. Any other value
            ' puts the label at the middle of the axis reference range; for example, Minimum 0 and
            ' Maximum 10 give 5.
            If IsNumeric(textLine.LocationH(textLine.LayType)) Then
                locationH = AxisRangeCalculator.TransformValue _
                          (CDbl(textLine.LocationH(textLine.LayType)), _
                          hAxis.Scale, hAxis.LogBaseId)
            Else
                locationH = (hAxis.Ref.Minimum + hAxis.Ref.Maximum) / 2
            End If

            If IsNumeric(textLine.LocationV(textLine.LayType)) Then
                locationV = AxisRangeCalculator.TransformValue _
                                   (CDbl(textLine.LocationV(textLine.LayType)), _
                                   vAxis.Scale, vAxis.LogBaseId)
            Else
                locationV = (vAxis.Ref.Minimum + vAxis.Ref.Maximum) / 2
            End If

            'checks for bar direction
            Dim posH, posV As Integer

            ' For horizontal bars the value axis lies across, so the vertical location is
            ' converted on hAxis and the horizontal location on vAxis.
            If horizontal = True Then
                posH = AxisGeometry.ToPixel(locationV, locationV,
                                            hAxis.Intercept, hAxis.Slope)
                posV = AxisGeometry.ToPixel(locationH, locationH,
                                            vAxis.Intercept, vAxis.Slope)
            Else
                posH = AxisGeometry.ToPixel(locationH, locationH,
                                            hAxis.Intercept, hAxis.Slope)
                posV = AxisGeometry.ToPixel(locationV, locationV,
                                            vAxis.Intercept, vAxis.Slope)
            End If

            ' The bounds are inclusive and are checked before any shift is applied, so a shift can
            ' push a drawn label past the plot edge.
            If minH <= posH And _
               posH <= maxH And _
               minV <= posV And _
               posV <= maxV Then

                Dim sngWtext As Single
                Dim sngHtext As Single

                'set text height
                TextMeasurer.MeasureText _
                 (textLine, sngWtext, _
                  sngHtext, gr)

                'define text location
                AxisRangeCalculator.DrawText(textLine, sngWtext, _
                                  sngHtext, posH + textLine.ShiftH(textLine.LayType), _
                                  posV - textLine.ShiftV(textLine.LayType), 4, _
                                  gr)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Places a label in the middle or at one end of the rectangle, chosen by position. With
    ''' horizontal set, the rectangle's Left/Right midpoint goes into intV and its Top/Bottom
    ''' extremes into intH.
    ''' </summary>
    Friend Sub DrawPieLabel(ByVal formType As _FormType, ByVal barValue As Double, _
                            ByVal secondValue As Double, ByVal baseValue As Double, _
                            ByVal rect As ChartStructures.RectangleType, _
                            ByVal horizontal As Boolean, ByVal textLine As ChartStructures.TextLineStructure, _
                            ByVal position As _LabelPosition, ByVal axisPos As Integer, _
                            ByVal vAxis As ChartStructures.AxisParmsType, _
                            ByVal hAxis As ChartStructures.AxisParmsType, _
                            ByRef gr As Graphics)

        If textLine.Active = 1 Then

            Dim sngHtext, sngWtext As Single

            'set text height
            TextMeasurer.MeasureText _
                 (textLine, sngWtext, sngHtext, gr)

            ' The Double results are rounded when stored in these Integers; for example, Left 10
            ' and Right 21 give a midpoint of 15.5, which becomes 16.
            Dim intH, intV As Integer

            ' A position other than Outside, Top or Bottom leaves both coordinates at 0, so the
            ' label is placed at the origin plus its shifts.
            Select Case position

                Case _LabelPosition.Outside
                    If horizontal = True Then
                        intV = (rect.Left + rect.Right) / 2 + sngHtext * 0.1
                        intH = (rect.Top + rect.Bottom) / 2 + sngWtext * 0.2
                    Else
                        intH = (rect.Left + rect.Right) / 2
                        intV = (rect.Top + rect.Bottom) / 2 + sngHtext * 0.1
                    End If

                Case _LabelPosition.Top
                    If horizontal = True Then
                        intV = (rect.Left + rect.Right) / 2 + sngHtext * 0.1
                        intH = MathHelper.Larger(rect.Top, rect.Bottom) - sngWtext * 0.5
                    Else
                        intH = (rect.Left + rect.Right) / 2
                        ' Top and Bottom take the smaller or larger edge with MinValue and Larger,
                        ' so the result does not depend on whether Top is less than Bottom.
                        intV = MathHelper.MinValue(rect.Top, rect.Bottom) + sngHtext * 0.6
                    End If

                Case _LabelPosition.Bottom
                    If horizontal = True Then
                        intV = (rect.Left + rect.Right) / 2 + sngHtext * 0.1
                        intH = MathHelper.MinValue(rect.Top, rect.Bottom) + sngWtext * 0.5
                    Else
                        intH = (rect.Left + rect.Right) / 2
                        intV = MathHelper.Larger(rect.Top, rect.Bottom) - sngHtext * 0.6
                    End If

            End Select

            ' Both branches apply the same shift, so the horizontal flag has no effect on this
            ' step.
            If horizontal = True Then
                intH = intH + textLine.ShiftH(textLine.LayType)
                intV = intV - textLine.ShiftV(textLine.LayType)
            Else
                intH = intH + textLine.ShiftH(textLine.LayType)
                intV = intV - textLine.ShiftV(textLine.LayType)
            End If

            ' DrawText receives zero width and height here, while every other draw routine in this
            ' module passes the measured size.
            sngWtext = 0
            sngHtext = 0

            AxisRangeCalculator.DrawText(textLine, sngWtext, sngHtext, intH, intV, 4, gr)

        End If

    End Sub

    ''' <summary>
    ''' Places a bar label relative to the bar's end or its base along the value axis; axisPos gives
    ''' the other coordinate.
    ''' </summary>
    Friend Sub DrawBarLabel(ByVal formType As _FormType, ByVal barValue As Double, _
                            ByVal secondValue As Double, ByVal baseValue As Double, _
                            ByVal horizontal As Boolean, ByVal textLine As ChartStructures.TextLineStructure, _
                            ByVal position As _LabelPosition, ByVal axisPos As Integer, _
                            ByVal vAxis As ChartStructures.AxisParmsType, _
                            ByVal hAxis As ChartStructures.AxisParmsType, _
                            ByRef gr As Graphics)

        'wrapper for DrawText sub
        'for extensions of linegroup labels
        'uses axis values
        If textLine.Active = 1 Then
            Dim sngHtext, sngWtext As Single

            'set text height
            TextMeasurer.MeasureText _
                  (textLine, sngHtext, sngWtext, gr)

            Dim intH, intV As Integer

            ' Bars at or above their base, and every bar on a Pareto form, take the first set of
            ' offsets. Bars below the base take the second set, where Top and Outside swap their
            ' offset shapes.
            If barValue >= baseValue Or _
                                                    formType = _FormType.ParetoFrm Then
                Select Case position
                    Case _LabelPosition.Outside
                        If horizontal = True Then
                            intH = AxisGeometry.ToPixel(barValue, barValue, _
                                                    hAxis.Intercept, hAxis.Slope) + sngWtext * 0.4
                            ' Subtracting half the measured size from axisPos centres the label
                            ' across the bar.
                            intV = axisPos - sngWtext * 0.5
                        Else
                            intH = axisPos - sngHtext * 0.5
                            intV = AxisGeometry.ToPixel(barValue, barValue, _
                                                    vAxis.Intercept, vAxis.Slope) - sngWtext * 1.2
                        End If

                    Case _LabelPosition.Top
                        If horizontal = True Then
                            intH = AxisGeometry.ToPixel(barValue, barValue, _
                                                    hAxis.Intercept, hAxis.Slope) - sngHtext - sngWtext * 0.4
                            intV = axisPos - sngWtext * 0.5
                        Else
                            intH = axisPos - sngHtext * 0.5
                            intV = AxisGeometry.ToPixel(barValue, barValue, _
                                                    vAxis.Intercept, vAxis.Slope) + sngWtext * 0.5
                        End If

                    Case _LabelPosition.Bottom
                        If horizontal = True Then
                            intH = AxisGeometry.ToPixel(baseValue, baseValue, _
                                                              hAxis.Intercept, hAxis.Slope) + sngWtext * 0.4
                            intV = axisPos - sngWtext * 0.5
                        Else
                            intH = axisPos - sngHtext * 0.5
                            intV = AxisGeometry.ToPixel(baseValue, baseValue, _
                                                              vAxis.Intercept, vAxis.Slope) - sngWtext * 1.2
                        End If
                End Select
                If horizontal = True Then
                    intH = intH + textLine.ShiftH(textLine.LayType)
                    intV = intV - textLine.ShiftV(textLine.LayType)
                Else
                    intH = intH + textLine.ShiftH(textLine.LayType)
                    intV = intV - textLine.ShiftV(textLine.LayType)
                End If
            Else
                ' Below-base bars have no Case Else either, so an unlisted position leaves the
                ' anchor at 0.
                Select Case position
                    Case _LabelPosition.Top
                        If horizontal = True Then
                            intH = AxisGeometry.ToPixel(barValue, barValue, _
                                                    hAxis.Intercept, hAxis.Slope) + sngWtext * 0.45
                            intV = axisPos - sngWtext * 0.5
                        Else
                            intH = axisPos - sngHtext * 0.5
                            intV = AxisGeometry.ToPixel(barValue, barValue, _
                                                    vAxis.Intercept, vAxis.Slope) - sngWtext * 1.35
                        End If

                    Case _LabelPosition.Outside
                        If horizontal = True Then
                            intH = AxisGeometry.ToPixel(barValue, barValue, _
                                                    hAxis.Intercept, hAxis.Slope) - sngHtext - sngWtext * 0.4
                            intV = axisPos - sngWtext * 0.5
                        Else
                            intH = axisPos - sngHtext * 0.5
                            intV = AxisGeometry.ToPixel(barValue, barValue, _
                                                     vAxis.Intercept, vAxis.Slope) + sngWtext * 0.4
                        End If

                    Case _LabelPosition.Bottom
                        If horizontal = True Then
                            intH = AxisGeometry.ToPixel(baseValue, baseValue, _
                                                    hAxis.Intercept, hAxis.Slope) - sngHtext - sngWtext * 0.4
                            intV = axisPos - sngWtext * 0.5
                        Else
                            intH = axisPos - sngHtext * 0.5
                            intV = AxisGeometry.ToPixel(baseValue, baseValue, _
                                                    vAxis.Intercept, vAxis.Slope) + sngWtext * 0.4
                        End If
                End Select
                ' For bars below the base the shift directions differ: horizontally ShiftH is
                ' subtracted, and vertically ShiftV is added.
                If horizontal = True Then
                    intH = intH - textLine.ShiftH(textLine.LayType)
                    intV = intV - textLine.ShiftV(textLine.LayType)
                Else
                    intH = intH + textLine.ShiftH(textLine.LayType)
                    intV = intV + textLine.ShiftV(textLine.LayType)
                End If
            End If
            ' Outside labels skip the range check and are always drawn. Top and Bottom labels are
            ' dropped when their centre leaves the axis span.
            If position <> _LabelPosition.Outside Then
                If horizontal = True Then
                    If intH + sngHtext / 2 < hAxis.Begin Or _
                       intH + sngHtext / 2 > hAxis.EndPt Then
                        Exit Sub
                    End If
                Else
                    ' The vertical test rejects values above Begin or below EndPt, so this code
                    ' expects vAxis.Begin to be the larger pixel value.
                    If intV + sngWtext / 2 > vAxis.Begin Or _
                       intV + sngWtext / 2 < vAxis.EndPt Then
                        Exit Sub
                    End If
                End If
            End If
            AxisRangeCalculator.DrawText(textLine, sngHtext, sngWtext, intH, intV, 4, _
                                gr)
        End If

    End Sub

    ''' <summary>
    ''' Draws a label around a marker point. Position 0 centres it on the point, 1 and 2 put it
    ''' above and below, and 3 and 4 put it right and left; values beyond 4 leave the anchor at 0.
    ''' </summary>
    Friend Sub DrawTickLabel(ByVal posX As Single, ByVal posY As Single, _
                             ByVal textLine As ChartStructures.TextLineStructure, ByVal position As Integer, _
                             ByVal markerSize As Single, ByRef gr As Graphics)


        'Positions text for parallel :: textLine Is the text, position Is its position
        If textLine.Active = 1 Then

            Dim sngHtext, sngWtext As Single

            'set text height
            TextMeasurer.MeasureText _
                 (textLine, sngWtext, sngHtext, gr)

            ' leftPos and topPos are the top-left corner that centres the text on the point, with
            ' topPos moved 2 pixels down.
            Dim leftPos As Single = posX - sngWtext / 2
            Dim topPos As Single = posY - sngHtext / 2 + 2
            Dim intH, intV As Integer

            Select Case position
                Case 0
                    intH = CInt(leftPos)
                    intV = CInt(topPos)
                Case 1
                    intH = CInt(leftPos)
                    ' The gap from the marker grows with markerSize/18. For example, a marker size
                    ' of 36 adds 2 pixels beyond half the text height.
                    intV = CInt(topPos - sngHtext / 2 - markerSize / 18)
                Case 2
                    intH = CInt(leftPos)
                    intV = CInt(topPos + sngHtext / 2 + markerSize / 18)
                Case 3
                    ' Example: posX 100, text width 20 and marker size 36 give leftPos 90, then 90
                    ' + 10 + 2 + 1 = 103. The right side gets 1 extra pixel and the left side 2.
                    intH = CInt(leftPos + sngWtext / 2 + markerSize / 18 + 1)
                    intV = CInt(topPos)
                Case 4
                    intH = CInt(leftPos - sngWtext / 2 - markerSize / 18 - 2)
                    intV = CInt(topPos)
            End Select

            ' Subtracting ShiftV means a positive vertical shift moves the label up, since GDI+ y
            ' grows downward.
            intH = intH + textLine.ShiftH(textLine.LayType)
            intV = intV - textLine.ShiftV(textLine.LayType)

            'define text location
            AxisRangeCalculator.DrawText(textLine, sngWtext, sngHtext, intH, intV, 4, _
                                                          gr)
        End If

    End Sub

    ''' <summary>
    ''' Scatter counterpart of DrawTickLabel, using named positions and a fixed 10-pixel gap instead
    ''' of one that scales with marker size.
    ''' </summary>
    Friend Sub DrawScatterLabel(ByVal posX As Single, ByVal posY As Single, _
                                ByVal textLine As ChartStructures.TextLineStructure, ByVal position As _LabelPositionScatter, _
                                ByRef gr As Graphics)

        'Positions text for scatter :: textLine Is the text, position Is its position
        If textLine.Active = 1 Then
            Dim sngHtext, sngWtext As Single

            'set text height
            TextMeasurer.MeasureText _
                 (textLine, sngWtext, sngHtext, gr)

            'define text location
            'vertical centering = plus 1 is correction for exact location
            Dim intH, intV As Integer
            ' An unlisted position value leaves the anchor at 0 before shifts.
            Select Case position
                Case _LabelPositionScatter.Center
                    intH = posX - sngWtext * 0.5
                    intV = posY - sngHtext * 0.5 + 1
                Case _LabelPositionScatter.Above
                    intH = posX - sngWtext * 0.5
                    ' Example: posY 50 and text height 12 give a centred top of 45, and Above
                    ' moves it to 45 - 6 - 10 = 29.
                    intV = posY - sngHtext * 0.5 + 1 - sngHtext * 0.5 - 10
                Case _LabelPositionScatter.Below
                    intH = posX - sngWtext * 0.5
                    intV = posY - sngHtext * 0.5 + 1 + sngHtext * 0.5 + 10
                Case _LabelPositionScatter.Left
                    intH = posX - sngWtext * 0.5 - sngWtext * 0.5 - 10
                    intV = posY - sngHtext * 0.5 + 1
                Case _LabelPositionScatter.Right
                    ' For Right the half-width terms cancel, so the text starts 10 pixels right of
                    ' posX.
                    intH = posX - sngWtext * 0.5 + sngWtext * 0.5 + 10
                    intV = posY - sngHtext * 0.5 + 1
            End Select

            intH = intH + textLine.ShiftH(textLine.LayType)
            intV = intV - textLine.ShiftV(textLine.LayType)

            'define text location
            AxisRangeCalculator.DrawText(textLine, sngWtext, sngHtext, intH, intV, 4, _
                                                                                             gr)
        End If

    End Sub

    ''' <summary>
    ''' Sets the fill and transparency of one line group from the axis line, the tickmark or the
    ''' matching group in sourceGroups, then applies the tickmark width and an angle offset.
    ''' </summary>
    Friend Sub ApplyLineGroupFill(ByVal index As Integer, _
                                  ByRef tickmark As ChartStructures.TickmarkStructure, _
                                  ByRef lineGroups As ChartStructures.LineGroupsStructure, _
                                  ByVal axisLine As ChartStructures.LineStructure, _
                                  ByVal sourceGroups As ChartStructures.LineGroupsStructure, _
                                  ByVal angle As Single)

        'for b-axis linegroup
        Dim groupLine As ChartStructures.LineStructure
        With lineGroups.Group(index)
            Select Case tickmark.FillSource
                Case _ObjectFormatSource.Axis
                    .Fill = axisLine.Fill.Clone
                    .Transparency = axisLine.Transparency
                Case _ObjectFormatSource.SingleBase
                    .Fill = tickmark.TickFill.Clone
                    .Transparency = tickmark.Transparency
                Case _ObjectFormatSource.Group
                    ' GetLineFormat is looked up with the same index being written, so
                    ' sourceGroups must have a group at that index.
                    groupLine = GetLineFormat(index, sourceGroups)
                    .Fill = groupLine.Fill.Clone
                    .Transparency = groupLine.Transparency
            End Select
            ' Width always comes from the tickmark, whatever FillSource is.
            .Style.Width = tickmark.Width
            ' The angle is added after the fill is replaced, so it offsets the chosen source's
            ' angle. When FillSource matches none of the three cases, the group keeps its current
            ' fill and each call adds angle to it again.
            .Fill.Angle = .Fill.Angle + angle
        End With

    End Sub

    ''' <summary>
    ''' Same as ApplyLineGroupFill except that the Group case reads fill and FillTransparency from
    ''' the symbol that GetCurrentSymbol returns for this index; the result still goes into
    ''' lineGroups.
    ''' </summary>
    Friend Sub ApplySymbolGroupFill(ByVal index As Integer, _
                                    ByRef tickmark As ChartStructures.TickmarkStructure, _
                                    ByRef lineGroups As ChartStructures.LineGroupsStructure, _
                                    ByVal axisLine As ChartStructures.LineStructure, _
                                    ByVal symbolGroups As ChartStructures.SymbolGroupsStructure, _
                                    ByVal angle As Single)

        'for 3d scatter symbolgroup
        Dim symbol As ChartStructures.SymbolStructure
        With lineGroups.Group(index)
            Select Case tickmark.FillSource
                Case _ObjectFormatSource.Axis
                    .Fill = axisLine.Fill.Clone
                    .Transparency = axisLine.Transparency
                Case _ObjectFormatSource.SingleBase
                    .Fill = tickmark.TickFill.Clone
                    .Transparency = tickmark.Transparency
                Case _ObjectFormatSource.Group
                    symbol = GetCurrentSymbol(index, symbolGroups)
                    .Fill = symbol.Fill.Clone
                    .Transparency = symbol.FillTransparency
            End Select
            .Style.Width = tickmark.Width
            ' As in ApplyLineGroupFill, the offset is added to whichever fill the group holds
            ' after the Select, including a fill left in place when no case matched.
            .Fill.Angle = .Fill.Angle + angle
        End With

    End Sub

End Module
End Namespace

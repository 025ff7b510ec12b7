' Configures a Nevron chart's legend placement and entry grid, styles title text lines, grows the
' chart control to fit its contents and sets the mouse cursor for the element under edit. It also
' defines three serializable settings structures for 3D data limits, walls and projections. Each
' structure reads one delimited string, and a different delimiter setting is used for each
' structure. Each one checks the field count first and falls back to its own reset or defaults
' when the string is too short. AutoSizeChart reads back the dock mode of the chart's first
' legend, so when that is the legend passed to ConfigureLegend, the legend must be configured
' before the chart is sized.
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.GraphicsCore
Imports BRAVATRO.Enums

Namespace Charting
Partial Module AxisBuilder

    ''' <summary>
    ''' Places the legend from legendSettings.Inside (0 for outside, 1 for inside) and a Position
    ''' index, then lays out the entry grid from EntryDirection and NumColumns, and finally sets
    ''' cell spacing and symbol size.
    ''' </summary>
    Public Sub ConfigureLegend(ByVal entryCount As Integer, ByVal legendSettings As _
        ChartStructures.LegendType, ByRef legend As NLegend)

        ' These defaults stand whenever Inside or Position matches no case below; the legend then
        ' stays undocked and keeps whatever ExpandMode it already had.
        legend.ContentAlignment = ContentAlignment.TopCenter

        legend.DockMode = PanelDockMode.None
        Select Case legendSettings.Inside
        Case 0 'Outside

            ' Outside positions 0 to 5 dock to the top or bottom edge with a fixed column count,
            ' and 6 to 11 dock to the left or right edge with a fixed row count. FitAlignment then
            ' places the legend inside its docked strip.
            Select Case legendSettings.Position

            Case 0: 'At TopLeft
                legend.DockMode = PanelDockMode.Top
                legend.Data.ExpandMode = LegendExpandMode.ColsFixed
                legend.FitAlignment = ContentAlignment.TopLeft
            Case 1: 'At TopCenter
                legend.DockMode = PanelDockMode.Top
                legend.Data.ExpandMode = LegendExpandMode.ColsFixed
                legend.FitAlignment = ContentAlignment.TopCenter
            Case 2: 'At TopRight
                legend.DockMode = PanelDockMode.Top
                legend.Data.ExpandMode = LegendExpandMode.ColsFixed
                legend.FitAlignment = ContentAlignment.TopRight
            Case 3: 'At BottomLeft
                legend.DockMode = PanelDockMode.Bottom
                legend.Data.ExpandMode = LegendExpandMode.ColsFixed
                legend.FitAlignment = ContentAlignment.BottomLeft
            Case 4: 'At BottomCenter
                legend.DockMode = PanelDockMode.Bottom
                legend.Data.ExpandMode = LegendExpandMode.ColsFixed
                legend.FitAlignment = ContentAlignment.BottomCenter
            Case 5: 'At BottomRight
                legend.DockMode = PanelDockMode.Bottom
                legend.Data.ExpandMode = LegendExpandMode.ColsFixed
                legend.FitAlignment = ContentAlignment.BottomRight
            Case 6: 'At LeftTop
                ' For left and right docking only the vertical part of FitAlignment changes, so
                ' the legend stays horizontally centred in the side strip.
                legend.DockMode = PanelDockMode.Left
                legend.Data.ExpandMode = LegendExpandMode.RowsFixed
                legend.FitAlignment = ContentAlignment.TopCenter
            Case 7: 'At LeftCenter
                legend.DockMode = PanelDockMode.Left
                legend.Data.ExpandMode = LegendExpandMode.RowsFixed
                legend.FitAlignment = ContentAlignment.MiddleCenter
            Case 8: 'At LeftBottom
                legend.DockMode = PanelDockMode.Left
                legend.Data.ExpandMode = LegendExpandMode.RowsFixed
                legend.FitAlignment = ContentAlignment.BottomCenter
            Case 9: 'At RightTop
                legend.DockMode = PanelDockMode.Right
                legend.Data.ExpandMode = LegendExpandMode.RowsFixed
                legend.FitAlignment = ContentAlignment.TopCenter
            Case 10: 'At RightCenter
                legend.DockMode = PanelDockMode.Right
                legend.Data.ExpandMode = LegendExpandMode.RowsFixed
                legend.FitAlignment = ContentAlignment.MiddleCenter
            Case 11: 'At RightBottom
                legend.DockMode = PanelDockMode.Right
                legend.Data.ExpandMode = LegendExpandMode.RowsFixed
                legend.FitAlignment = ContentAlignment.BottomCenter
            End Select


        Case 1 'Inside

            ' Inside positions reuse the outside numbers for the shared spots (0 to 5, 7 and 10)
            ' and add 12 for the centre. Positions 6, 8, 9 and 11 have no inside case and leave
            ' the legend undocked.
            Select Case legendSettings.Position

            Case 0: 'At TopLeft
                legend.DockMode = PanelDockMode.Top
                legend.FitAlignment = ContentAlignment.TopLeft
            Case 1: 'At TopCenter
                legend.DockMode = PanelDockMode.Top
                legend.FitAlignment = ContentAlignment.TopCenter
            Case 2: 'At TopRight
                legend.DockMode = PanelDockMode.Top
                legend.FitAlignment = ContentAlignment.TopRight

            Case 7: 'At CenterLeft
                legend.DockMode = PanelDockMode.Left
                legend.FitAlignment = ContentAlignment.MiddleLeft
            Case 12: 'At CenterCenter
                ' The centre legend is not docked. It is placed at 50% and 50% of its parent and
                ' aligned MiddleCenter on that point.
                legend.DockMode = PanelDockMode.None
                legend.ContentAlignment = ContentAlignment.MiddleCenter
                legend.Location = New NPointL(New NLength(50, NRelativeUnit.ParentPercentage), New _
                    NLength(50, NRelativeUnit.ParentPercentage))
            Case 10: 'At CenterRight
                legend.DockMode = PanelDockMode.Right
                legend.FitAlignment = ContentAlignment.MiddleRight

            Case 3: 'At BottomLeft
                legend.DockMode = PanelDockMode.Bottom
                legend.FitAlignment = ContentAlignment.BottomLeft
            Case 4: 'At BottomCenter
                legend.DockMode = PanelDockMode.Bottom
                legend.FitAlignment = ContentAlignment.BottomCenter
            Case 5: 'At BottomRight
                legend.DockMode = PanelDockMode.Bottom
                legend.FitAlignment = ContentAlignment.BottomRight

            End Select

            ' Every inside legend, including an unmatched position, ends up with a fixed row
            ' count.
            legend.Data.ExpandMode = LegendExpandMode.RowsFixed

        End Select

        ' The grid is sized after placement. Direction 0 keeps the expand mode chosen by the
        ' position, while 1 and 2 override it. Any other value leaves the counts untouched.
        Select Case legendSettings.EntryDirection
        Case 0 'down
            If legendSettings.NumColumns <> 0 Then
                legend.Data.ColCount = legendSettings.NumColumns
                ' The division is floating point, so 7 entries over 2 columns gives 3.5 before it
                ' is stored in RowCount.
                legend.Data.RowCount = entryCount / legendSettings.NumColumns
            Else
                ' With no column count, the default follows the expand mode set above: 5 columns
                ' for top or bottom docking, or 10 rows for side or inside legends.
                If legend.Data.ExpandMode = LegendExpandMode.ColsFixed Then
                    legend.Data.ColCount = 5
                ElseIf legend.Data.ExpandMode = LegendExpandMode.RowsFixed Then
                    legend.Data.RowCount = 10
                End If
            End If
        Case 1 'across
            ' Across layout forces a fixed column count even for side or inside legends, using
            ' NumColumns or 5 by default.
            legend.Data.ExpandMode = LegendExpandMode.ColsFixed
            If legendSettings.NumColumns <> 0 Then
                legend.Data.ColCount = legendSettings.NumColumns
            Else
                legend.Data.ColCount = 5
            End If
        Case 2
            legend.Data.ExpandMode = LegendExpandMode.RowsFixed
            If legendSettings.NumColumns <> 0 Then
                ' NumColumns is the divisor here as well. For example, 7 entries and 2 columns
                ' give 3.5, which MathHelper.RoundValue turns into the row count.
                Dim rows As Double = entryCount / legendSettings.NumColumns
                legend.Data.RowCount = MathHelper.RoundValue(rows)
            Else
                legend.Data.RowCount = 10
            End If

        End Select

        ' The MarginInside values are passed in index order 0, 3, 1, 2, not 0 to 3, so the meaning
        ' of each index depends on the parameter order of CreateMargins.
        legend.Data.CellMargins = CreateMargins(legendSettings.MarginInside(0), legendSettings.MarginInside(3), legendSettings.MarginInside(1), legendSettings.MarginInside(2))
        legend.Data.TextOffset = CreateLength(legendSettings.MarginInsideBetweenSymText)
        legend.Data.MarkYOffset = CreateLength(legendSettings.MarginInsideBetweenColumns)
        ' The legend symbol size is always 16 by 16, whatever the settings say.
        legend.Data.MarkSize = CreateSize(16.0R, 16.0R)

    End Sub

    ''' <summary>
    ''' Fills text, margin and textStyle from one text line structure. The three ByRef outputs are
    ''' written only when the line is active.
    ''' </summary>
    Public Sub ApplyTextLineStyle(ByVal textLine As ChartStructures.TextLineStructure, _
            ByRef text As String, ByRef margin As NSizeL, ByRef textStyle As NTextStyle)
        ' An inactive line leaves all three outputs exactly as the caller passed them.
        If textLine.Active = 0 Then Exit Sub


        text = textLine.Text
        ApplyTextStyle(textLine, textStyle)
        ' Orientation and alignment are set after ApplyTextStyle, so these values win over
        ' anything it set. Rotation and HortAlign are read at fixed indices 1 and 0.
        textStyle.Orientation = textLine.Rotation(1)

        ' A HortAlign value other than 0, 1 or 2 keeps the alignment already on textStyle.
        Select Case textLine.HortAlign(0)
        Case 0 'Left
            textStyle.StringFormatStyle.HorzAlign = Nevron.HorzAlign.Left
        Case 1 'Center
            textStyle.StringFormatStyle.HorzAlign = Nevron.HorzAlign.Center
        Case 2 'Right
            textStyle.StringFormatStyle.HorzAlign = Nevron.HorzAlign.Right
        End Select

        ' The margin width comes from MarginAbove(0) and its height is fixed at 1.
        margin = CreateSize(textLine.MarginAbove(0), 1.0R)

    End Sub

    ''' <summary>
    ''' Computes the size the chart needs: the data area, the outside legend, every label panel and
    ''' the plot margins. The result is returned in chartWidth and chartHeight, and the control is
    ''' resized to it unless resize is False.
    ''' </summary>
    Public Sub AutoSizeChart(ByVal plotData As ChartStructures.PlotDataType, _
        ByVal legendSettings As ChartStructures.LegendType, ByRef chartWidth As Integer, _
        ByRef chartHeight As Integer, ByRef chart As NChartControl, _
        Optional ByVal resize As Boolean = True)
        Dim oldHeight As Integer
        Dim oldWidth As Integer
        ' Legend and label areas are measured from a layout at the current control size, and
        ' resizing can change them. The pass repeats until a pass leaves the size unchanged, with
        ' at most 10 passes.
        For attempt As Integer = 1 To 10
            oldHeight = chart.Size.Height
            oldWidth = chart.Size.Width

            ' Calculate and RecalcLayout must run before the ContentArea values are read, or they
            ' would reflect the previous size.
            chart.Document.Calculate()
            chart.Document.RecalcLayout(chart.View.Context)

            ' The totals restart from the data size on every pass, so each pass is a fresh
            ' measurement, not a running sum.
            chartWidth = plotData.DataWidth
            chartHeight = plotData.DataHeight

            If legendSettings.Active = 1 Then

                Select Case legendSettings.Inside
                Case 0 'outside

                    ' Only the first legend is measured. A top or bottom legend adds height with
                    ' Margin(2) and Margin(3), and a left or right one adds width with Margin(0)
                    ' and Margin(1).
                    Select Case chart.Legends(0).DockMode
                    Case PanelDockMode.Bottom, PanelDockMode.Top

                        chartHeight += CType(chart.Legends(0), NContentPanel).ContentArea.Height
                        chartHeight += legendSettings.Margin(2)
                        chartHeight += legendSettings.Margin(3)
                    Case PanelDockMode.Left, PanelDockMode.Right

                        chartWidth += CType(chart.Legends(0), NContentPanel).ContentArea.Width
                        chartWidth += legendSettings.Margin(0)
                        chartWidth += legendSettings.Margin(1)
                    End Select
                ' An inside legend sits over the plot and adds nothing to the size.
                Case 1 'inside
                End Select
            End If

            ' Labels add only height: each label adds its content height plus its top and bottom
            ' padding.
            For Each panel As NPanel In chart.Panels
                If panel Is Nothing = False AndAlso TypeOf panel Is NLabel Then
                    chartHeight += CType(panel, NLabel).ContentArea.Height 'Get the correct Text Height

                    chartHeight += CType(panel, NLabel).Padding.Top.Value
                    chartHeight += CType(panel, NLabel).Padding.Bottom.Value

                End If
            Next

            ' Worked case: DataHeight 300, a top legend 40 high with margins 5 and 5, one label 20
            ' high with padding 2 and 2, and plot margins 10 and 10 give 300 + 50 + 24 + 20 = 394.
            chartHeight += plotData.Margin(3)
            chartHeight += plotData.Margin(2)

            chartWidth += plotData.Margin(0)
            chartWidth += plotData.Margin(1)
            If resize Then
                chart.Size = New Size(chartWidth, chartHeight)
            End If
            ' When resize is False the size never changes, so the loop ends after one pass with
            ' the measured size in the ByRef outputs.
            If oldHeight = chart.Size.Height And oldWidth = chart.Size.Width Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only the axis and tick elements get the hand cursor on the chart view's mouse service. Every
    ''' other element, including those not listed, gets the default cursor.
    ''' </summary>
    Public Sub SetChartCursor(ByVal element As ChartElement, ByRef chart As NChartControl)
        With chart

            Select Case element

            Case ChartElement.CanvasWall, ChartElement.CustomShape, ChartElement.Label, _
                    ChartElement.LabelBack, ChartElement.LabelFrame, ChartElement.Legend, ChartElement.LegendFrame
                CType(.View.GetServiceOfType(GetType(INMouseService)), INMouseService).DefaultCursor = _
                        Cursors.Default

            Case ChartElement.Axes, ChartElement.MajorTickLines, ChartElement.MajorTickUnits, _
                    ChartElement.MinorTickLines, ChartElement.MinorTickUnits, ChartElement.Tick
                CType(.View.GetServiceOfType(GetType(INMouseService)), INMouseService).DefaultCursor = _
                        Cursors.Hand

            Case Else
                CType(.View.GetServiceOfType(GetType(INMouseService)), INMouseService).DefaultCursor = _
                Cursors.Default
            End Select

        End With

    End Sub

    <Serializable()> Partial Structure DataLimits3DType
        Implements ICloneable
        ''' <summary>
        ''' Holds group counts, per-axis minimum and maximum and the IntsOnly flag for each axis.
        ''' The layout is shared by Clone, ParseFromText and Serialize.
        ''' </summary>
        Public Version As Integer
        Public Custom As Integer
        Public NumGroups As Integer
        Public NumSubGroups As Integer
        Public NumPointsPerGroup As Integer
        Public ZMin As Double
        Public ZMax As Double
        Public YMin As Double
        Public YMax As Double
        Public XMin As Double
        Public XMax As Double
        Public ZIntsOnly As Integer
        Public YIntsOnly As Integer
        Public XIntsOnly As Integer

        ''' <summary>
        ''' Copies all fourteen fields into a new value and returns it boxed, so callers must cast
        ''' it back to DataLimits3DType.
        ''' </summary>
        Friend Function Clone() As Object Implements _
            ICloneable.Clone
            Dim ObjectCopy As New DataLimits3DType
            ObjectCopy.Version = Version
            ObjectCopy.Custom = Custom
            ObjectCopy.NumGroups = NumGroups
            ObjectCopy.NumSubGroups = NumSubGroups
            ObjectCopy.NumPointsPerGroup = NumPointsPerGroup
            ObjectCopy.ZMin = ZMin
            ObjectCopy.ZMax = ZMax
            ObjectCopy.YMin = YMin
            ObjectCopy.YMax = YMax
            ObjectCopy.XMin = XMin
            ObjectCopy.XMax = XMax
            ObjectCopy.ZIntsOnly = ZIntsOnly
            ObjectCopy.YIntsOnly = YIntsOnly
            ObjectCopy.XIntsOnly = XIntsOnly
            Return ObjectCopy
        End Function

        Friend Sub ParseFromText(ByVal StringData As String)
            Dim StringDataArray() As String = {StringTable2.GetText(2624)}


            Dim StringDataCount, x As Integer

            ' ParseFields splits the string on FieldDelimiter into StringDataArray and returns the
            ' field count checked below.
            StringDataCount = LineParser.ParseFields(StringData, ReportSettings.FieldDelimiter, StringDataArray)

            ' With fewer than 14 fields the limits are reset and nothing from the string is kept.
            If StringDataCount < 14 Then
                InitValuesFromAnotherObject()
                Exit Sub 'This string does not contain compatible data
            End If

            x = 0

            ' Reading starts at index 1, so element 0 is never used. The fourteen reads follow the
            ' same order that Serialize writes.
            x += 1
            Version = CInt(ColorConversion.ToDouble2(StringDataArray(x)))

            x += 1
            NumGroups = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            NumSubGroups = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            NumPointsPerGroup = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            XMin = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            XMax = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            XIntsOnly = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            YMin = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            YMax = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            YIntsOnly = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            ZMin = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            ZMax = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            ZIntsOnly = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            Custom = ColorConversion.ToDouble2(StringDataArray(x))

        End Sub

        ''' <summary>
        ''' Writes the fourteen fields joined by FieldDelimiter, with no leading or trailing
        ''' delimiter, in the order ParseFromText reads them.
        ''' </summary>
        Friend Function Serialize() As String
            Dim Delims As String = ReportSettings.FieldDelimiter
            Dim StringData As String


            StringData = Version.ToString
            StringData += Delims & NumGroups.ToString
            StringData += Delims & NumSubGroups.ToString
            StringData += Delims & NumPointsPerGroup.ToString
            ' Double.ToString with no format uses the current culture, so the decimal separator in
            ' the output follows the machine's settings.
            StringData += Delims & XMin.ToString
            StringData += Delims & XMax.ToString
            StringData += Delims & XIntsOnly.ToString
            StringData += Delims & YMin.ToString
            StringData += Delims & YMax.ToString
            StringData += Delims & YIntsOnly.ToString
            StringData += Delims & ZMin.ToString
            StringData += Delims & ZMax.ToString
            StringData += Delims & ZIntsOnly.ToString
            StringData += Delims & Custom.ToString
            Return StringData

        End Function

    End Structure

    Partial Structure WallSettings
        Implements ICloneable

        ''' <summary>
        ''' NumLayers, ShowWall and WallWidth are plain values. WallStyleSet and WallFill are nested
        ''' structures with their own text formats and clone logic.
        ''' </summary>
        Public NumLayers As Integer
        Public ShowWall As _YesNo
        Public WallStyleSet As ChartStructures.LineGroupsStructure
        Public WallFill As ChartStructures.FillFormatStructure
        Public WallWidth As Integer


        ''' <summary>
        ''' Splits on ListDelimiter and requires at least five fields, read from index 1 in the
        ''' order layers, show flag, line style, fill and width.
        ''' </summary>
        Friend Sub LoadFromString(ByVal StringData As String)
            Dim StringDataArray() As String = {StringTable2.GetText(2624)}


            Dim StringDataCount, x As Integer

            StringDataCount = LineParser.ParseFields(StringData, ReportSettings.ListDelimiter, StringDataArray)

            ' With fewer than 5 fields the wall is reset through Make with
            ' No and white, and nothing from the string is kept.
            If StringDataCount < 5 Then

                Make(_YesNo.No, Color.White)

                Exit Sub 'This string does not contain compatible data
            End If

            x = 0

            x += 1
            NumLayers = CInt(ColorConversion.ToDouble2(StringDataArray(x)))

            x += 1
            ShowWall = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            ' The line style and the fill each take one whole field and hand it to their own
            ' parser, which updates these fields in place.
            WallStyleSet.Parse(StringDataArray(x))

            x += 1
            WallFill.ParseText(StringDataArray(x))

            x += 1
            WallWidth = CInt(ColorConversion.ToDouble2(StringDataArray(x)))

        End Sub

        ''' <summary>
        ''' Returns a boxed copy that callers cast back to WallSettings. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New WallSettings
            With Copy
                .NumLayers = NumLayers
                .ShowWall = ShowWall
                .WallStyleSet = DirectCast(WallStyleSet.Clone(), ChartStructures.LineGroupsStructure)
                .WallFill = DirectCast(WallFill.Clone(), ChartStructures.FillFormatStructure)
                .WallWidth = WallWidth
            End With
            Return Copy
        End Function
    End Structure

    Partial Structure ProjectionSettings
        Implements ICloneable

        ''' <summary>
        ''' Holds one projection's statistics (mean, median, range, standard deviation, skewness,
        ''' kurtosis, total) along with an include flag and a display style.
        ''' </summary>
        Public Id As Integer
        Public Mean As Double
        Public Median As Double
        Public Minimum As Double
        Public Maximum As Double
        Public StdDeviation As Double
        Public IsIncluded As _YesNo
        Public DisplayStyle As _Display
        Public Skewness As Double
        Public Kurtosis As Double
        Public Total As Double


        ''' <summary>
        ''' Resets every statistic to fixed values. IsIncluded and DisplayStyle become Yes and
        ''' Show_3D only when UserLayers is True; otherwise they keep their current values.
        ''' </summary>
        Friend Sub DefaultBar3D(Optional ByVal UserLayers As Boolean = True)
            Id = 0
            Mean = -40.0R
            Median = 30.0R
            Minimum = 0.0R
            Maximum = 100.0R
            StdDeviation = 60.0R
            If UserLayers = True Then
                IsIncluded = BRAVATRO.Enums._YesNo.Yes
            End If
            Skewness = 100.0R
            Kurtosis = 100.0R
            Total = 100.0R
            If UserLayers = True Then
                DisplayStyle = BRAVATRO.Enums._Display.Show_3D
            End If
        End Sub


        ''' <summary>
        ''' Sets the same range, deviation and skewness as DefaultBar3D, then picks mean, median,
        ''' kurtosis and total by Selection.
        ''' </summary>
        Friend Sub DefaultBar3DandDotsSettings(ByVal PlotMode As _BarOrDot, _
         ByVal Selection As Integer, Optional ByVal UserLayers As Boolean = True)

            Id = 0
            Minimum = 0.0R
            Maximum = 100.0R
            StdDeviation = 60.0R
            If UserLayers = True Then
                IsIncluded = BRAVATRO.Enums._YesNo.Yes
            End If
            Skewness = 100.0R
            ' Selection 2 gives the same values as DefaultBar3D. Any Selection other than 1 or 2
            ' leaves Mean, Median, Kurtosis and Total unchanged.
            Select Case Selection
            Case 1
                Mean = -16.0R
                Median = 16.0R
                Kurtosis = 125.0R

                Total = 15.0R
            Case 2
                Mean = -40.0R
                Median = 30.0R
                Kurtosis = 100.0R

                Total = 100.0R
            End Select

            If UserLayers = True Then
                DisplayStyle = BRAVATRO.Enums._Display.Show_3D
            End If
        End Sub

        ''' <summary>
        ''' Splits on ValueDelimiter and requires at least eleven fields, read from index 1.
        ''' DisplayStyle is read last, not in its declared position.
        ''' </summary>
        Friend Sub LoadFromString(ByVal StringData As String)
            Dim StringDataArray() As String = {StringTable2.GetText(2624)}


            Dim StringDataCount, x As Integer

            StringDataCount = LineParser.ParseFields(StringData, ReportSettings.ValueDelimiter, StringDataArray)

            If StringDataCount < 11 Then
                ' The fallback uses the default UserLayers of True, so a short string always
                ' leaves the projection included and shown in 3D.
                DefaultBar3D()
                Exit Sub 'This string does not contain compatible data
            End If

            x = 0

            x += 1
            Id = CInt(ColorConversion.ToDouble2(StringDataArray(x)))

            x += 1
            Mean = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            Median = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            Minimum = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            Maximum = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            StdDeviation = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            IsIncluded = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            Skewness = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            Kurtosis = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            Total = ColorConversion.ToDouble2(StringDataArray(x))

            x += 1
            DisplayStyle = CInt(ColorConversion.ToDouble2(StringDataArray(x)))

        End Sub


    End Structure

End Module
End Namespace

Imports Nevron.GraphicsCore
Imports Nevron.Chart
Imports BRAVATRO.Enums

Namespace Charting
    Partial Module AxisBuilder

        Public Sub AddRegressionSurfaces(ByVal pType As ScatterPlotModels.ScatterPlot3DInType, ByVal PlotOptions3D As ScatterPlotModels.ScatterPlot3DType, ByVal pd As ChartStructures.MeanPlaneGroup(), ByRef Chart1 As NChart)
            'Check to see if Net Regression is On
            If PlotOptions3D.RegLine.Active <> 0 Or PlotOptions3D.RegFill.Active <> _YesNo.No Then

                'Draw the regression plane
                Dim ReglineNumCalcs As Integer
                ' Slots are indexed by group number starting at 1, and index 0 is not used. A
                ' group with Count 0 leaves its slot as Nothing and gets no series.
                Dim Sur As NMeshSurfaceSeries() = New NMeshSurfaceSeries(pType.SPL.NumGroups) {}
                Dim ii As Integer
                ' The grid has at least two points per side, so the step divisor (ReglineNumCalcs
                ' - 1) is never zero. A value of 1 or less still gives a 2x2 grid.
                ReglineNumCalcs = System.Math.Max(PlotOptions3D.RegLine.NumCalcs, 2)

                'In principle, this code should work the same for Logarithmic Axes
                'as for linear axes. This because the grid is calculated on a logarithmic
                'scale (how could it be otherwise, with a logarithmic axis?). Do not forget,
                'the minimum and maximum of a logarithmic axis in Nevron need to be
                'logarithms of the corresponding values.

                'Min and max regression plane bounds
                Dim RXMax, GRMax As Double
                Dim RXMin, GRMin, xval, zval As Double
                'Plot bounds
                Dim XMax, XMin As Double

                ' These ranges are read before any surface is added, so the axis scales must
                ' already be configured when this runs.
                RXMin = Chart1.Axes(2).ScaleConfigurator.Minimum
                RXMax = Chart1.Axes(2).ScaleConfigurator.Maximum
                XMin = Chart1.Axes(0).ScaleConfigurator.Minimum
                XMax = Chart1.Axes(0).ScaleConfigurator.Maximum
                GRMin = Chart1.Axes(4).ScaleConfigurator.Minimum
                GRMax = Chart1.Axes(4).ScaleConfigurator.Maximum
                For ii = 1 To PlotOptions3D.PD.NumGroups
                    If pd(ii).Count > 0 Then
                        'reg plane
                        Sur(ii) = DirectCast(Chart1.Series.Add(SeriesType.MeshSurface), NMeshSurfaceSeries)
                        Sur(ii).Data.SetGridSize(ReglineNumCalcs, ReglineNumCalcs)
                        For AKUp = 1 To ReglineNumCalcs
                            For LMUp = 1 To ReglineNumCalcs
                                ' Grid points run evenly from axis 2's minimum to its maximum, and
                                ' both ends are included. For example, with 5 points and a range
                                ' of 0 to 10, xval is 0, 2.5, 5, 7.5 and 10.
                                xval = RXMin + (AKUp - 1) * (RXMax - RXMin) / (ReglineNumCalcs - 1)

                                ' zval steps the same way across the range of axis 4. The surface
                                ' therefore covers the current scale ranges, not the span of the
                                ' group's own data.
                                zval = GRMin + (LMUp - 1) * (GRMax - GRMin) / (ReglineNumCalcs - 1)

                                'zval = a + b*x + c*y +d*xy+e*x^2+F*y^2

                                Dim datzval As Double = pd(ii).Coefficients(1) + _
                                                    xval * pd(ii).Coefficients(2) + _
                                                    zval * pd(ii).Coefficients(3) + _
                                                    xval * zval * pd(ii).Coefficients(4) + _
                                                    xval * xval * pd(ii).Coefficients(5) + _
                                                    zval * zval * pd(ii).Coefficients(6)

                                ' The loop counters start at 1, but the mesh grid indices start at
                                ' 0.
                                Sur(ii).Data.SetValue(AKUp - 1, LMUp - 1, datzval, xval, zval)

                                'Check to see if the Data points in the Reg Plane
                                'are within the Plot Bounds.
                                'IF NOT then change the clip mode of the axes
                                If AxisRangeCalculator.IsWithin(datzval, XMin, XMax) = False Then
                                    ' Once any grid value falls outside the range, axes 0 and 1
                                    ' get this clip mode. Nothing in this sub sets it back, so it
                                    ' stays for all later points and groups.
                                    Chart1.Axes(0).ClipMode = CType(1, AxisClipMode)
                                    Chart1.Axes(1).ClipMode = CType(1, AxisClipMode)
                                End If

                            Next
                        Next

                        'Need to set color for Curve Fit per Group in the Data Series
                        StyleRegressionSurface(ii, PlotOptions3D, pd(ii), Sur(ii))

                    End If
                Next

            End If
        End Sub


        Public Sub AddMeanPlaneMarker(ByVal i As Integer, ByVal side As AxisSide, ByVal PlotOptions3D As ScatterPlotModels.ScatterPlot3DType, ByVal pd As ChartStructures.MeanPlaneGroup, ByRef axZ As NAxis)

            Dim constLine1 As NAxisConstLine = New NAxisConstLine()
            Dim lineStruct As ChartStructures.LineStructure
            Dim FillStructure As ChartStructures.FillFormatStructure


            Select Case side
                Case AxisSide.MeanXLine, AxisSide.Bottom2
                    'Mean Plane X plot
                    If pd.SearchIndex > 0 Then
                        constLine1.Value = pd.SearchValueX
                    Else
                        constLine1.Value = 0
                    End If

                    lineStruct = LineRenderer.GetLineFormat(i, PlotOptions3D.MeanPlaneXLine.Line, PlotOptions3D.Symbols)


                    If PlotOptions3D.MeanPlaneXLine.Active <> 0 Then
                        constLine1.Mode = ConstLineMode.Line
                    Else
                        ' With the line turned off, the marker is drawn as a plane and its stroke
                        ' is made fully transparent, so only the fill can show.
                        constLine1.Mode = ConstLineMode.Plane
                        lineStruct.Transparency = 100
                    End If

                    'Fill for Constant Line
                    FillStructure = LineRenderer.GetFillFormat(i, PlotOptions3D.MeanPlaneXFill, PlotOptions3D.MeanPlaneXLine.Line, PlotOptions3D.Symbols)

                    ' This runs after the line check, so an active fill always wins. The marker
                    ' becomes a plane even when the line is active.
                    If PlotOptions3D.MeanPlaneXFill.Active <> _YesNo.No Then
                        constLine1.Mode = ConstLineMode.Plane
                    End If


                Case AxisSide.Left2, AxisSide.MeanYFill
                    'Mean Plane Y plotset
                    If pd.SearchIndex > 0 Then
                        constLine1.Value = pd.SearchValueY
                    Else
                        constLine1.Value = 0
                    End If

                    lineStruct = LineRenderer.GetLineFormat(i, PlotOptions3D.MeanPlaneYLine.Line, PlotOptions3D.Symbols)

                    If PlotOptions3D.MeanPlaneYLine.Active <> 0 Then
                        constLine1.Mode = ConstLineMode.Line
                    Else
                        constLine1.Mode = ConstLineMode.Plane
                        lineStruct.Transparency = 100
                    End If

                    ApplyStrokeStyle(lineStruct, constLine1.StrokeStyle)

                    'Fill for Constant Line
                    FillStructure = LineRenderer.GetFillFormat(i, PlotOptions3D.MeanPlaneYFill, PlotOptions3D.MeanPlaneYLine.Line, PlotOptions3D.Symbols)

                    If PlotOptions3D.MeanPlaneYFill.Active <> _YesNo.No Then
                        constLine1.Mode = ConstLineMode.Plane
                    End If

                Case AxisSide.Front
                    'Mean Plane Z Plot Set
                    If pd.SearchIndex > 0 Then
                        constLine1.Value = pd.SearchValueZ
                    Else
                        constLine1.Value = 0
                    End If

                    lineStruct = LineRenderer.GetLineFormat(i, PlotOptions3D.MeanPlaneZLine.Line, PlotOptions3D.Symbols)

                    If PlotOptions3D.MeanPlaneZLine.Active <> 0 Then
                        constLine1.Mode = ConstLineMode.Line
                    Else
                        constLine1.Mode = ConstLineMode.Plane
                        lineStruct.Transparency = 100
                    End If


                    'Fill for Constant Line
                    FillStructure = LineRenderer.GetFillFormat(i, PlotOptions3D.MeanPlaneZFill, PlotOptions3D.MeanPlaneZLine.Line, PlotOptions3D.Symbols)

                    If PlotOptions3D.MeanPlaneZFill.Active <> _YesNo.No Then
                        constLine1.Mode = ConstLineMode.Plane
                    End If


            End Select
            ' The stroke is applied after the Select, so it picks up the Transparency set in
            ' whichever case ran.
            ApplyStrokeStyle(lineStruct, constLine1.StrokeStyle)

            'Add fill to Constant Line
            ApplyFillStyle(FillStructure.Fill.SolidColor, FillStructure.Transparency, constLine1.FillStyle)

            axZ.ConstLines.Add(constLine1)

        End Sub

        Public Sub AddBarReferenceLine(ByVal PlotSet As BarChart3DBuilder.BarChart3DStructure, ByRef axZ As NAxis)
            If PlotSet.ReferenceValueFrame.Active = 1 Or PlotSet.ShowReferenceValueFill = _YesNo.Yes Then
                'Draw a reference line on the Z Axis
                Dim constLine1 As NAxisConstLine = New NAxisConstLine()
                Dim lineStruct As ChartStructures.LineStructure

                constLine1.Value = PlotSet.BarReferenceValue
                lineStruct = LineRenderer.GetLineFormat(PlotSet.ReferenceValueFrame.Line)

                ' Same rule as the mean planes: with no active frame, the line is drawn as a plane
                ' with an invisible stroke. The fill option below can still force plane mode.
                If PlotSet.ReferenceValueFrame.Active <> 0 Then
                    constLine1.Mode = ConstLineMode.Line
                Else
                    constLine1.Mode = ConstLineMode.Plane
                    lineStruct.Transparency = 100
                End If

                'reference value should have a color fill
                If PlotSet.ShowReferenceValueFill = _YesNo.Yes Then
                    ' The fill check comes last, so a visible fill always makes the reference
                    ' marker a plane.
                    constLine1.Mode = ConstLineMode.Plane
                End If

                ApplyStrokeStyle(lineStruct, constLine1.StrokeStyle)

                ApplyFillStyle(PlotSet.ReferenceValueFill.SolidColor, PlotSet.ReferenceValueFillTransparency, constLine1.FillStyle)

                Dim CLAxisZVal As Integer = axZ.ConstLines.Add(constLine1)

            End If

        End Sub

        Public Sub StyleRegressionSurface(ByVal i As Integer, ByVal PlotOptions3D As ScatterPlotModels.ScatterPlot3DType, ByVal pd As ChartStructures.MeanPlaneGroup, ByRef Sur As NMeshSurfaceSeries)
            Dim lineStruct As ChartStructures.LineStructure
            Dim FillStructure As ChartStructures.FillFormatStructure

            'Set Line Options for Reg Plane
            lineStruct = LineRenderer.GetLineFormat(i, PlotOptions3D.RegLine.Line, PlotOptions3D.Symbols)

            ' The mesh frame is drawn only when the regression line is active. Otherwise it is
            ' hidden and its stroke is fully transparent.
            If PlotOptions3D.RegLine.Active <> 0 Then
                Sur.FrameMode = SurfaceFrameMode.Mesh
            Else
                Sur.FrameMode = SurfaceFrameMode.None
                lineStruct.Transparency = 100
            End If

            'Set Fill for Reg Line
            FillStructure = LineRenderer.GetFillFormat(i, PlotOptions3D.RegFill, PlotOptions3D.RegLine.Line, PlotOptions3D.Symbols)

            'Set the Fill for Data Series
            If PlotOptions3D.RegFill.Active <> _YesNo.No Then
                Sur.FillMode = CType(3, SurfaceFillMode)
                Sur.ShadingMode = CType(1, ShadingMode)
            Else
                Sur.FillMode = SurfaceFillMode.None
            End If

            ApplyStrokeStyle(lineStruct, Sur.FrameStrokeStyle)

            ApplyFillStyle(FillStructure.Fill.SolidColor, FillStructure.Transparency, Sur.FillStyle)

        End Sub

        Public Sub ApplyWallSettings(ByVal autoHideWalls As _YesNo, ByVal walls As WallSettings(), ByRef chart As NChart)
            ' walls must hold at least six entries. The settings index does not follow the wall
            ' type order, so any change must keep each index paired with its wall.
            With walls(0)
                Dim wall As NChartWall = chart.Wall(CType(0, ChartWallType))
                ApplyWall(autoHideWalls, walls(0), wall)
            End With

            With walls(1)
                Dim wall As NChartWall = chart.Wall(CType(2, ChartWallType))
                ApplyWall(autoHideWalls, walls(1), wall)
            End With

            With walls(2)
                Dim wall As NChartWall = chart.Wall(CType(4, ChartWallType))
                ApplyWall(autoHideWalls, walls(2), wall)
            End With

            With walls(3)
                Dim wall As NChartWall = chart.Wall(CType(5, ChartWallType))
                ApplyWall(autoHideWalls, walls(3), wall)
            End With

            With walls(4)
                Dim wall As NChartWall = chart.Wall(CType(3, ChartWallType))
                ApplyWall(autoHideWalls, walls(4), wall)
            End With

            With walls(5)
                Dim wall As NChartWall = chart.Wall(CType(1, ChartWallType))
                ApplyWall(autoHideWalls, walls(5), wall)
            End With

        End Sub

        Public Sub ApplyWall(ByVal autoHideWalls As _YesNo, ByVal settings As WallSettings, ByRef wall As NChartWall)

            'Determine if the wall is visible
            wall.VisibilityMode = If(settings.ShowWall <> _YesNo.Yes, CType(1, WallVisibilityMode), If(autoHideWalls = _YesNo.Yes, CType(2, WallVisibilityMode), CType(0, WallVisibilityMode)))

            ' Hidden walls return before styling, so their border, fill and width keep whatever
            ' values they had before.
            If wall.VisibilityMode = CType(1, WallVisibilityMode) Then
                Return
            End If

            'Determine the walls color and size
            ApplyStrokeStyle(settings.WallStyleSet.Group(settings.WallStyleSet.Grp), wall.BorderStyle)
            ApplyFillStyle(settings.WallFill.Fill.SolidColor, settings.WallFill.Transparency, wall.FillStyle)

            wall.Width = CSng(settings.WallWidth)

        End Sub

        ' Lighting Option for Bar, Scatter and Plot
        Public Sub ApplyLightModel(ByVal LightControl As LightModelKind, ByVal useAmbient As _YesNo, ByVal ambientColor As Color, ByRef LightModel1 As NLightModel)

            Dim NEWLightModel As PredefinedLightModel
            Dim LightModel2 As NLightModel = New NLightModel

            'Select the Light Model in Nevron
            Select Case LightControl
                Case LightModelKind.Neutral : NEWLightModel = CType(0, PredefinedLightModel)
                Case LightModelKind.Bright : NEWLightModel = CType(13, PredefinedLightModel)
                Case LightModelKind.Warm : NEWLightModel = CType(14, PredefinedLightModel)
                Case LightModelKind.Cool : NEWLightModel = CType(1, PredefinedLightModel)
                Case LightModelKind.Soft : NEWLightModel = CType(2, PredefinedLightModel)
                Case LightModelKind.Sharp : NEWLightModel = CType(3, PredefinedLightModel)
                Case LightModelKind.Metallic : NEWLightModel = CType(4, PredefinedLightModel)
                Case LightModelKind.Glossy : NEWLightModel = CType(5, PredefinedLightModel)
                Case LightModelKind.Matte : NEWLightModel = CType(6, PredefinedLightModel)
                Case LightModelKind.Chrome : NEWLightModel = CType(7, PredefinedLightModel)
                Case LightModelKind.Pastel : NEWLightModel = CType(8, PredefinedLightModel)
                Case LightModelKind.Dark : NEWLightModel = CType(9, PredefinedLightModel)
                Case LightModelKind.Dim : NEWLightModel = CType(10, PredefinedLightModel)
                Case LightModelKind.Neon : NEWLightModel = CType(11, PredefinedLightModel)
                Case LightModelKind.Satin : NEWLightModel = CType(12, PredefinedLightModel)

            End Select


            LightModel2.SetPredefinedLightModel(NEWLightModel)

            'Updating for the ambient color from User Input
            If useAmbient = _YesNo.Yes Then
                LightModel2.GlobalAmbientLight = ambientColor
            End If

            ' The caller's light model is replaced with this new instance, not changed in place.
            LightModel1 = LightModel2

        End Sub

        ' Sets the projection, including the settings of the projection page. The settings' fields: Mean the
        ' rotation, Median the elevation, Minimum the viewer rotation, StdDeviation the perspective angle,
        ' Maximum the zoom, IsIncluded fit to bounds, DisplayStyle 2-D or 3-D, Skewness, Kurtosis and Total
        ' the depth, width and height in percent.
        Public Sub ApplyProjection(ByVal projection As ProjectionSettings, ByVal LoadSPl As Boolean, ByRef graph3D1 As NChart)
            'Set the projection
            graph3D1.Projection.SetPredefinedProjection(CType(15, PredefinedProjection))
            graph3D1.Projection.Rotation = CSng(projection.Mean)
            graph3D1.Projection.Elevation = CSng(projection.Median)
            graph3D1.Projection.ViewerRotation = CSng(projection.Minimum)
            graph3D1.Projection.PerspectiveAngle = CSng(projection.StdDeviation)
            graph3D1.Projection.Zoom = CSng(projection.Maximum)

            'This control fills the inner plot bounds along the axes.
            graph3D1.BoundsMode = If(projection.IsIncluded <> _YesNo.Yes, BoundsMode.None, BoundsMode.Fit)

            ' This comes after the zoom is set from the zoom, so fitted bounds in 3D mode
            ' override the user's zoom with 100.
            If projection.IsIncluded = _YesNo.Yes And projection.DisplayStyle = _Display.Show_3D Then
                graph3D1.Projection.Zoom = 100
            End If


            ' Each size is a percentage of 55. For example, 100% gives 55 and 50% gives 27.5.
            graph3D1.Depth = 55.0F * CSng(projection.Skewness / 100)
            graph3D1.Width = 55.0F * CSng(projection.Kurtosis / 100)
            graph3D1.Height = 55.0F * CSng(projection.Total / 100)


            ' With LoadSPl set, 3D is always enabled, whatever DisplayMode says.
            If LoadSPl = False Then
                graph3D1.Enable3D = (projection.DisplayStyle = _Display.Show_3D)
            Else
                graph3D1.Enable3D = True
            End If

        End Sub

    End Module
End Namespace

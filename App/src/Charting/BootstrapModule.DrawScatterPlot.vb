' Builds a scatter plot into a Windows metafile in one long routine that runs in fixed stages. It
' reads the input rows into per-group point arrays and weighted regression sums. From those it
' derives fitted, residual, confidence, loess, spline and connect-point series, then sizes the X
' axes (2 and 3) and the Y axes (0 and 1) to cover the data and every series. After the legend and
' layout are worked out, it maps data to metafile coordinates and paints items in the order given
' by plot.PaintListBoxOrder. The background worker is checked between stages so a cancel ends the
' drawing early.
Namespace Charting
Partial Module BootstrapModule
    ''' <summary>
    ''' Builds all series from plotIn and draws them into the metafile named by plotIn.SPL.MetaFileName.
    ''' Results and layout are kept in plot, and worker is polled so the work can stop between stages. X
    ''' uses axes 2 and 3, and Y uses axes 0 and 1.
    ''' </summary>
    Public Sub DrawScatterPlot(ByRef plotIn As ChartStructures.ScatterPlotInType, ByRef plot As ChartStructures.ScatterPlotType, ByRef worker As System.ComponentModel.BackgroundWorker)
        '   Layout Plot
        plot.Meta.SetOrientation(plot.PlotData.Orientation)

        ' Initialize runs before NumGroups, N, ZMin, ZMax and the log-scale flags of PlotData are
        ' assigned further down, so those later assignments are the values this call leaves
        ' behind.
        plot.PlotData.Initialize()
        plot.PlotSubType = plotIn.SPL.PlotSubType
        '--------------------------------
        Select Case (plotIn.SPL.ShowAlpha)
            ' ShowAlpha 0 makes PAR take the no-intercept choice from the input value. ShowAlpha 1
            ' makes it use plot.NoIntercept. Any other value leaves both flags unchanged.
            Case 0
                plot.AlphaFlag = 1
                plot.NoIntFlag = 1
            Case 1
                plot.AlphaFlag = 0
                plot.NoIntFlag = 0
        End Select
        ' Alpha and the no-intercept input are copied on every call, whatever ShowAlpha is. The
        ' flags set just above only decide which of the two no-intercept values each group's
        ' regression sums take as their model type.
        plot.Alpha_In = plotIn.SPL.Alpha
        plot.InputNoIntercept = plotIn.SPL.NoInt
        '--------------------------------
        If (FileHelpers.FileExists(plotIn.SPL.MetaFileName) <> 0) Then
            FileHelpers.DeleteFile(plotIn.SPL.MetaFileName)
        End If
        plot.MFName = plotIn.SPL.MetaFileName

        Using mf As System.Drawing.Imaging.Metafile = AxisRangeCalculator.CreateMetafile(plot.MFName)
            ' When no metafile can be created, the routine leaves at once and nothing is drawn.
            ' Only the settings made above stay in plot. The label texts have not been built at
            ' this point, so skipping the cleanup at the end leaves nothing behind.
            If (IsNothing(mf)) Then
                Exit Sub
            End If

            ' The Graphics object records every drawing call into the metafile. It is nested
            ' inside the metafile's Using block, so it is disposed first and the recording ends
            ' before the metafile itself is closed.
            Using gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(mf)
                gr.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                ' The text hint comes from a numeric report setting cast to the TextRenderingHint
                ' enum, so the setting must hold one of that enum's values.
                gr.TextRenderingHint = CType(ReportSettings.TextRenderingHintValue, System.Drawing.Text.TextRenderingHint)

                '   Default Value Initialization (Labels)
                LineRenderer.InitAxisLabels(plot.Axis, plotIn.SPL.Labels)
                ' The axis links are made before the four InitAxis calls. Later code treats each
                ' linked pair as one axis: for example, the X plot limits are read from axis 3
                ' while the X scale comes from axis 2.
                AxisRangeCalculator.LinkAxes(plot.Axis(2), plot.Axis(0))
                AxisRangeCalculator.LinkAxes(plot.Axis(3), plot.Axis(1))
                '----------------------------
                ChartAxisHelpers.InitAxis(2, plot.Axis(2))
                ChartAxisHelpers.InitAxis(3, plot.Axis(3))
                ChartAxisHelpers.InitAxis(0, plot.Axis(0))
                ChartAxisHelpers.InitAxis(1, plot.Axis(1))

                '------------------------------------------------------------------------
                '   Initialize Data Arrays
                '------------------------------------------------------------------------
                plot.PlotData.NumGroups = plotIn.SPL.NumGroups

                ' Amount is the floored frequency, and X and Yest are the parsed X and Y of the
                ' current row. FIXP and YestFIXP are the parse flags, and a row counts only when
                ' both are True.
                Dim Amount, X As Double
                Dim FIXP, YestFIXP As Boolean

                Dim GValue As String
                Dim Weight As Double

                ' TWwF is the per-row product of frequency and weight. It multiplies every
                ' regression sum, and it must be positive for a row to be kept.
                Dim TWwF As Double
                Dim I, J, K, L, N As Integer

                Dim Yest As Double
                Dim ZZ As Double
                Dim XScale, YScale As Integer
                Dim XMinPlot, YMinPlot, XMaxPlot, YMaxPlot As Double
                Dim XScaled, YScaled, XMax, XMin, YMax, YMin As Double
                ' XMaxGroup and XMinGroup hold each group's range of scaled X values, which feeds
                ' the loess parameters. XMin and XMax track the unscaled X range over all groups,
                ' which feeds the X axes.
                Dim XMaxGroup() As Double, XMinGroup() As Double
                Dim Xp, Yp As Single
                Dim NumLinesOn As Integer
                Dim PlotArray() As ChartStructures.PlotArrayType
                Dim PAR() As ChartStructures.RegressionData
                Dim FILLFLAG As Boolean
                Dim ExpandFlag As Boolean
                Dim GroupNum As Integer
                Dim Group As Integer
                Dim PtGroup As Integer
                Dim Sorted() As Integer
                Dim NumValid As Integer
                Dim SumFreq, SumWFreq As Double
                Dim Counter As ChartStructures.BinCounter

                ' XXX carries one evaluation point through the curve-fit routines. XVal is the
                ' plotted X and XTran its transformed value. The results (Yhat, LCL, UCL, YRaw,
                ' FVal, LPL, UPL) are read back from it after each call.
                Dim XXX As CurveFit.FuncDataType

                ' RL holds one series per line type, indexed by the IDs assigned below, and its
                ' series 0 holds the raw points of each group. RLFP holds only a series 0: the
                ' same points, repeated by frequency, which the loess and spline fits read.
                Dim RL As ChartStructures.SeriesTable
                Dim RLFP As ChartStructures.SeriesTable

                Dim Slope, Intercept As Double
                Dim PtXSize As Integer
                Dim Sym As ChartStructures.SymbolStructure
                Dim SHAP As Integer
                Dim RadChg As Double
                Dim LineFmt As ChartStructures.LineStructure
                Dim MetaSubTitle As String
                Dim LineBoxLen As Integer
                Dim LineBox() As Integer

                ' Only the first MaxLegendGroups groups get legend names and visibility flags.
                ' With a limit of 10 and 14 groups this is 10; with 3 groups it is 3.
                Dim MaxNumGroupsReformatted As Integer = MathHelper.MinInt(ReportSettings.MaxLegendGroups, plot.PlotData.NumGroups)

                ' GroupCount is indexed from 1 to NumGroups. Slot 0 is unused, as in every
                ' group-indexed array in this routine.
                ReDim plot.GroupCount(plot.PlotData.NumGroups)

                '------------------------------------------------------------------------
                '   Number of Points in each Group
                '------------------------------------------------------------------------
                For Group = 1 To plot.PlotData.NumGroups
                    ' Init type 1 gives every group the same fixed point count. Otherwise
                    ' RoutineSet 0 takes each group's own observation count from CG, and sets 1, 2
                    ' and 3 all take NumRows from the fitted table. Any other RoutineSet leaves
                    ' the count at 0, and a zero count keeps that group's fitted, confidence,
                    ' loess, spline and connect lines from being painted.
                    If (plotIn.SPL.GraphicsInitType = 1) Then
                        plot.GroupCount(Group) = plot.DataLimits.NumPointsPerGroup
                    Else
                        Select Case (plotIn.SPL.CF.FPT.RoutineSet)
                            Case 0
                                plot.GroupCount(Group) = plotIn.SPL.CG(Group).NumObs
                            Case 2
                                plot.GroupCount(Group) = plotIn.SPL.CF.FPT.NumRows
                            Case 1
                                plot.GroupCount(Group) = plotIn.SPL.CF.FPT.NumRows
                            Case 3
                                plot.GroupCount(Group) = plotIn.SPL.CF.FPT.NumRows
                        End Select
                    End If
                Next Group

                ReDim PAR(plot.PlotData.NumGroups)
                Counter.N = 0

                '=================================================================
                '   Determine Whether or Not there are Lines to be Plotted
                '=================================================================
                FILLFLAG = False
                ' FILLFLAG here means that some fit-based item needs the regression sums. That is
                ' the case for a regression line or fill, a residual line, or confidence lines or
                ' fill when the fitted table allows intervals (NoCI = 0). The result becomes each
                ' group's PAR.Active flag; later the same variable is reused as a scratch flag in
                ' the paint loop.
                If (((plot.RegLine.Active Or plot.RegFill.Active) <> 0)) Then FILLFLAG = True
                If (plot.ResidLine.Active <> 0) Then FILLFLAG = True
                If ((plotIn.SPL.CF.FPT.NoCI = 0) AndAlso ((plot.ConfidenceIndividual.Active Or plot.CLIndFill.Active) <> 0)) Then FILLFLAG = True

                ' Each shown group's legend name is copied from the input. When there are more
                ' groups than the limit, the last shown group's name gets a string-table text
                ' appended. Example: with a limit of 10 and 14 groups, group 10 carries the extra
                ' text and groups 11 to 14 get no name here.
                For Group = 1 To MaxNumGroupsReformatted
                    plot.Symbols.Group(Group).Text = plotIn.SPL.GroupName(Group)
                    If (plot.PlotData.NumGroups > ReportSettings.MaxLegendGroups) Then
                        If (Group = ReportSettings.MaxLegendGroups) Then plot.Symbols.Group(Group).Text = (plot.Symbols.Group(Group).Text & StringTable2.GetText(181242))
                    End If
                Next Group

                '---------------------------------------------------------------

                For Group = 1 To plot.PlotData.NumGroups
                    ' Every accumulator that the point loop adds to starts at zero for each group.
                    ' Because of that, PAR(g).Count ends up as the number of points of group g
                    ' that have both scaled values present.
                    With PAR(Group)
                        If (plot.NoIntFlag = 0) Then
                            .ModelType = plot.NoIntercept
                        Else
                            .ModelType = plot.InputNoIntercept
                        End If
                        .SumFreq = 0.0#
                        .SumWeights = 0.0#
                        .Count = 0
                        .SumX = 0.0#
                        .SumY = 0.0#
                        .SumXW = 0.0#
                        .SumYW = 0.0#
                        .SumXY = 0.0#
                        .SumX2 = 0.0#
                        .SumY2 = 0.0#
                        .OutOfRangeError = False
                        .Active = FILLFLAG
                    End With
                Next

                '------------------------------------------------------------------------
                '   Assign Line Series Identifiers
                '------------------------------------------------------------------------
                RL.NumSeries = 0
                ' IDs 1 and 2 are always assigned: the regression line shares ID 1 with its fill,
                ' and the confidence limits share ID 2 with their fill. This holds even when those
                ' items are off, so both IDs can index RL without a check. Further IDs follow in
                ' the fixed order spline, loess, residual, connect-points, each only when active.
                ' Example: with spline and connect-points on, spline gets 3, connect gets 4 and
                ' NumSeries is 4.
                ReDim RL.SeriesIds(20)
                RL.NumSeries = RL.NumSeries + 1
                plot.RegLine.ID = RL.NumSeries
                plot.RegFill.ID = RL.NumSeries
                RL.NumSeries = RL.NumSeries + 1
                plot.ConfidenceIndividual.ID = RL.NumSeries
                plot.CLIndFill.ID = RL.NumSeries
                If ((plot.Spline.Active Or plot.SplineFill.Active) <> 0) Then
                    RL.NumSeries = RL.NumSeries + 1
                    plot.Spline.ID = RL.NumSeries
                End If
                If ((plot.Loess.Active Or plot.LoessFill.Active) <> 0) Then
                    RL.NumSeries = RL.NumSeries + 1
                    plot.Loess.ID = RL.NumSeries
                End If
                If (plot.ResidLine.Active <> 0) Then
                    RL.NumSeries = RL.NumSeries + 1
                    plot.ResidLine.ID = RL.NumSeries
                End If
                If ((plot.ConnLine.Active Or plot.ConnFill.Active) <> 0) Then
                    RL.NumSeries = RL.NumSeries + 1
                    plot.ConnLine.ID = RL.NumSeries
                End If
                ' Series are indexed from 0 to NumSeries, so this holds the raw-point series 0
                ' plus every assigned ID.
                ReDim RL.Series(RL.NumSeries)

                ' ExpandFlag is set exactly when a loess or spline series exists. Those two fits
                ' are the only readers of the frequency-expanded copy in RLFP, so that copy is
                ' built only then.
                ExpandFlag = False
                If ((plot.Loess.Active Or plot.LoessFill.Active) <> 0) Then ExpandFlag = True
                If ((plot.Spline.Active Or plot.SplineFill.Active) <> 0) Then ExpandFlag = True

                ReDim RLFP.Series(0)
                ReDim RLFP.Series(0).Groups(plot.PlotData.NumGroups)
                ReDim XMaxGroup(plot.PlotData.NumGroups)
                ReDim XMinGroup(plot.PlotData.NumGroups)

                '------------------------------------------------------------------------
                '   Initialize Group Data
                '------------------------------------------------------------------------
                For K = 0 To RL.NumSeries
                    RL.Series(K).NumGroups = plot.PlotData.NumGroups
                    ReDim RL.Series(K).Groups(plot.PlotData.NumGroups)
                    If (K = 0) Then
                        For Group = 1 To plot.PlotData.NumGroups
                            ' The extreme starting values let a group's first point become both
                            ' its minimum and its maximum. A group that receives no point keeps
                            ' these starting values.
                            XMaxGroup(Group) = -1.0E+308
                            XMinGroup(Group) = 1.0E+308
                            With RL.Series(0).Groups(Group)
                                .validRowsCount = 0
                                ReDim .obsIndex(plotIn.SPL.NumRows)
                                ReDim .predictedSums(plotIn.SPL.NumRows)
                                ReDim .YValues(plotIn.SPL.NumRows)
                                ReDim .Y2Values(plotIn.SPL.NumRows)

                                ' ZValues and Labels exist only when a radius or data-label
                                ' variable is chosen. Every later access to them sits behind the
                                ' same RadiusVar or DataLabelVar test.
                                If (plotIn.SPL.RadiusVar > 0) Then
                                    ReDim .ZValues(plotIn.SPL.NumRows)
                                End If

                                If (plotIn.SPL.DataLabelVar > 0) Then
                                    ReDim .Labels(plotIn.SPL.NumRows)
                                End If

                                ReDim .Weights(plotIn.SPL.NumRows)
                                ReDim .Frequencies(plotIn.SPL.NumRows)

                                .LowIndex = 0
                                .HighIndex = 0
                            End With
                        Next Group
                    End If
                Next K

                '----------------------------------------------------
                '   Calculate DataMin, DataMax, Collect Points
                '----------------------------------------------------
                NumValid = 0
                SumFreq = 0.0#
                SumWFreq = 0.0#

                ' PlotArray is filled compactly from index 1 with kept rows only, so after the
                ' loop only its first NumValid entries are used. It is cut to that size before
                ' drawing.
                ReDim PlotArray(plotIn.SPL.NumRows)

                ' XScale and YScale are the scale settings of axes 2 and 0, and they are handed to
                ' ParseValue for every row.
                XScale = plot.Axis(2).Scale
                YScale = plot.Axis(0).Scale
                XMinPlot = plot.Axis(3).Ref.MinPlot
                YMinPlot = plot.Axis(0).Ref.MinPlot
                XMaxPlot = plot.Axis(3).Ref.MaxPlot
                YMaxPlot = plot.Axis(0).Ref.MaxPlot

                ' The overall data extremes start inverted, so the first kept row sets both ends
                ' of each range.
                XMin = 1.0E+308
                XMax = -1.0E+308

                YMin = 1.0E+308
                YMax = -1.0E+308

                ' ZMin and ZMax collect the radius variable's range over the stored points. The
                ' symbol stage turns that range into symbol sizes.
                plot.PlotData.ZMin = 1.0E+308
                plot.PlotData.ZMax = -1.0E+308

                For I = 1 To plotIn.SPL.NumRows

                    '   Added DataLabels and Radius Variables
                    With plotIn.XYData(I)
                        ' Each row yields X and Y through ParseValue, each with its own flag. A
                        ' row is dropped when either flag is False or when its frequency times
                        ' weight is not positive.
                        Call ChartHelpers.ParseValue(.X, XScale, X, FIXP)
                        Call ChartHelpers.ParseValue(.Y, YScale, Yest, YestFIXP)

                        ' Negative weights and frequencies are clamped to zero, which makes TWwF
                        ' zero and drops the row. Int rounds down, so a frequency of 2.7 counts as
                        ' 2 and one of 0.9 counts as 0, which drops the row. Example: F 3 and W
                        ' 0.5 give TWwF 1.5.
                        Weight = .W
                        If (Weight < 0.0#) Then Weight = 0.0#

                        Amount = Int(.F)
                        If (Amount < 0.0#) Then Amount = 0.0#
                        TWwF = Amount * Weight

                        If (plotIn.SPL.RadiusVar > 0) Then
                            ZZ = CDbl(.Z)
                        Else
                            ' -1.7E+308 marks a missing value throughout this routine. Symbol
                            ' sizing checks for it and uses the default size 100 instead.
                            ZZ = -1.7E+308
                        End If

                        If (plotIn.SPL.DataLabelVar > 0) Then
                            GValue = .Text
                        Else
                            GValue = ""
                        End If
                    End With

                    If (YestFIXP And FIXP And (TWwF > 0.0#)) Then
                        NumValid = NumValid + 1
                        SumFreq = SumFreq + Amount
                        SumWFreq = SumWFreq + Amount * Weight
                        Counter.N = NumValid

                        With PlotArray(NumValid)
                            .X = X
                            .Y = Yest
                            .F = Amount
                            .W = Weight
                            .Z = ZZ
                            If (plotIn.SPL.DataLabelVar > 0) Then .Text = GValue

                            ' The scaled values come from TransformValue, given each axis's scale
                            ' and log base. A result of -1.7E+308 is treated as missing for that
                            ' axis.
                            .XScaled = AxisRangeCalculator.TransformValue(.X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                            .YScaled = AxisRangeCalculator.TransformValue(.Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)

                            XScaled = .XScaled
                            YScaled = .YScaled

                            ' The group number comes straight from the input row and indexes RL,
                            ' PAR and the group X ranges. It must therefore lie between 1 and
                            ' NumGroups.
                            .Group = plotIn.XYData(I).Group

                            ' Only points with both scaled values present enter the group point
                            ' lists, the group X ranges and the regression sums. Series 0 stores
                            ' the scaled X and Y, and all fitted series and the symbol drawing
                            ' work from those.
                            If ((Not (XScaled = -1.7E+308)) And (Not (YScaled = -1.7E+308))) Then
                                PtGroup = .Group
                                With RL.Series(0).Groups(PtGroup)
                                    .validRowsCount = .validRowsCount + 1
                                    ' obsIndex records the input row of each stored point, and the
                                    ' frequency expansion copies it along with the point.
                                    .obsIndex(.validRowsCount) = I
                                    .predictedSums(.validRowsCount) = XScaled
                                    .YValues(.validRowsCount) = YScaled
                                    .Frequencies(.validRowsCount) = Amount
                                    .Weights(.validRowsCount) = Weight

                                    ' The per-group X range is kept in scaled units and covers
                                    ' only the stored points.
                                    If (.predictedSums(.validRowsCount) > XMaxGroup(PtGroup)) Then XMaxGroup(PtGroup) = .predictedSums(.validRowsCount)
                                    If (.predictedSums(.validRowsCount) < XMinGroup(PtGroup)) Then XMinGroup(PtGroup) = .predictedSums(.validRowsCount)

                                    If (plotIn.SPL.RadiusVar > 0) Then
                                        .ZValues(.validRowsCount) = ZZ
                                        If (Not (ZZ = -1.7E+308)) Then
                                            If (ZZ > plot.PlotData.ZMax) Then plot.PlotData.ZMax = ZZ
                                            If (ZZ < plot.PlotData.ZMin) Then plot.PlotData.ZMin = ZZ
                                        End If
                                    End If

                                    If (plotIn.SPL.DataLabelVar > 0) Then
                                        .Labels(.validRowsCount) = GValue
                                    End If
                                End With

                                ' Every sum is weighted by frequency times weight. Only points
                                ' with both scaled values present take part, so Count can be
                                ' lower than the group's raw row count.
                                With PAR(.Group)
                                    .Count = .Count + 1
                                    .SumFreq = .SumFreq + Amount
                                    .SumWeights = .SumWeights + TWwF
                                    .SumX = .SumX + XScaled * TWwF
                                    .SumY = .SumY + YScaled * TWwF
                                    .SumXW = .SumXW + XScaled * TWwF
                                    .SumYW = .SumYW + YScaled * TWwF
                                    .SumXY = .SumXY + (XScaled * YScaled) * TWwF
                                    .SumX2 = .SumX2 + (XScaled * XScaled) * TWwF
                                    .SumY2 = .SumY2 + (YScaled * YScaled) * TWwF
                                End With
                            End If

                            ' The overall X and Y extremes use the unscaled values. They include
                            ' rows kept in PlotArray even when a scaled value for that row is
                            ' missing.
                            If (X > XMax) Then XMax = X
                            If (X < XMin) Then XMin = X
                            If (Yest > YMax) Then YMax = Yest
                            If (Yest < YMin) Then YMin = Yest
                            '----------------------------------------------------------
                        End With
                    End If
                Next I

                ' With no kept rows, both axes fall back to a width-one range starting at the last
                ' parsed values. When there are no rows at all, X and Yest are still 0, giving 0
                ' to 1 on both axes.
                If (NumValid = 0) Then
                    XMin = X
                    XMax = X + 1.0#
                    YMin = Yest
                    YMax = Yest + 1.0#
                End If

                ' Trimming makes each point array's upper bound equal validRowsCount. Y2Values,
                ' ZValues and Labels keep their NumRows size; their readers stop at
                ' validRowsCount.
                For Group = 1 To RL.Series(0).NumGroups
                    With RL.Series(0).Groups(Group)
                        ReDim Preserve .obsIndex(.validRowsCount)
                        ReDim Preserve .predictedSums(.validRowsCount)
                        ReDim Preserve .YValues(.validRowsCount)
                        ReDim Preserve .Frequencies(.validRowsCount)
                        ReDim Preserve .Weights(.validRowsCount)
                    End With

                    '   Points Repeated by Frequency (Loess/Spline)
                    If (ExpandFlag) Then
                        With RLFP.Series(0).Groups(Group)
                            .validRowsCount = CInt(PAR(Group).SumFreq)
                            ReDim .predictedSums(.validRowsCount)
                            ReDim .YValues(.validRowsCount)
                            ReDim .obsIndex(.validRowsCount)
                            ReDim .Weights(.validRowsCount)
                            K = 0
                            For N = 1 To RL.Series(0).Groups(Group).validRowsCount
                                For L = 1 To CInt(RL.Series(0).Groups(Group).Frequencies(N))
                                    K = K + 1
                                    .predictedSums(K) = RL.Series(0).Groups(Group).predictedSums(N)
                                    .YValues(K) = RL.Series(0).Groups(Group).YValues(N)
                                    .Weights(K) = RL.Series(0).Groups(Group).Weights(N)
                                    .obsIndex(K) = RL.Series(0).Groups(Group).obsIndex(N)
                                Next L
                            Next N
                        End With
                    End If
                Next Group

                '----------------------------------------------------
                '   Connect Points Line (Sorted Data Points)
                '----------------------------------------------------
                If ((plot.ConnLine.Active Or plot.ConnFill.Active) <> 0) Then
                    For Group = 1 To plot.PlotData.NumGroups
                        With RL.Series(plot.ConnLine.ID).Groups(Group)
                            .validRowsCount = RL.Series(0).Groups(Group).validRowsCount
                            ReDim .predictedSums(.validRowsCount)
                            ReDim .YValues(.validRowsCount)
                            ReDim Sorted(.validRowsCount)

                            Select Case (plot.ConnLine.Option1)
                                Case 0
                                    For K = 1 To .validRowsCount
                                        Sorted(K) = K
                                    Next K
                                Case 1
                                    Call RankUtilities.SortIndices2(.validRowsCount, RL.Series(0).Groups(Group).predictedSums, Sorted)
                                Case 2
                                    Call RankUtilities.SortIndices2(.validRowsCount, RL.Series(0).Groups(Group).YValues, Sorted)
                            End Select

                            For K = 1 To .validRowsCount
                                L = Sorted(K)
                                .predictedSums(K) = RL.Series(0).Groups(Group).predictedSums(L)
                                .YValues(K) = RL.Series(0).Groups(Group).YValues(L)
                            Next K
                        End With
                    Next Group

                    ' This is the first cancellation check, and it comes before any fit statistics
                    ' are computed. It only runs when a connect-point series is active.
                    If (worker.CancellationPending = True) Then
                        Exit Sub
                    End If
                End If

                ' The statistics are updated from the accumulated sums before the residual and
                ' approximate confidence stages. Those stages read Slope, Intercept and MSE from
                ' PAR.
                For I = 1 To plot.PlotData.NumGroups
                    Call ChartHelpers.UpdateFitStatistics(PAR(I))
                Next

                '---------------------------------------------------------------------------
                '   Calculate Residual Line
                '---------------------------------------------------------------------------
                If (plot.ResidLine.Active <> 0) Then
                    ' Init type 2 evaluates the stored fit from plotIn.SPL.CF. Init type 1 uses the
                    ' slope and intercept from PAR. Any other value builds no residual line.
                    Select Case (plotIn.SPL.GraphicsInitType)
                        ' For function fits, each point is evaluated at its own X. The residual
                        ' series stores the observed Y in YValues and the predicted Y in Y2Values,
                        ' and painting draws a segment between them at that X.
                        Case 2
                            '   Functions
                            Dim FF As CurveFit.FuncDataType
                            Dim X1 As Double
                            Dim XOrig As Double
                            Dim YPred As Double
                            ReDim FF.P_V(plot.PlotData.NumGroups)

                            '   Pre-Calculated Line Details
                            For I = 1 To plot.PlotData.NumGroups
                                With RL.Series(plot.ResidLine.ID).Groups(I)
                                    .validRowsCount = RL.Series(0).Groups(I).validRowsCount
                                    ReDim .predictedSums(.validRowsCount)
                                    ReDim .YValues(.validRowsCount)
                                    ReDim .Y2Values(.validRowsCount)

                                    For J = 1 To RL.Series(0).Groups(I).validRowsCount
                                        ' FF.XVal and FF.XTran are set before the Compute calls
                                        ' receive FF, and each result is read back from FF.FVal or
                                        ' FF.YTran.
                                        FF.XVal = RL.Series(0).Groups(I).predictedSums(J)
                                        FF.XTran = CurveFitMath.ForwardTransform(plotIn.SPL.CF.FPT.XTransNo, FF.XVal)
                                        XOrig = RL.Series(0).Groups(I).predictedSums(J)
                                        X1 = CurveFitMath.ForwardTransform(plotIn.SPL.CF.FPT.XTransNo, XOrig)

                                        Select Case (plotIn.SPL.CF.FPT.FuncType)
                                            ' With FuncType 1, RoutineSet 0 models are evaluated
                                            ' at the forward-transformed X. The prediction is
                                            ' mapped back with the inverse Y transform, and the
                                            ' bias adjustment is applied when CF.Bias is set. The
                                            ' stored X stays untransformed.
                                            Case 1
                                                .predictedSums(J) = XOrig
                                                Select Case (plotIn.SPL.CF.FPT.RoutineSet)
                                                    Case 0
                                                        ComputeModelValue(X1, plotIn.SPL.CF.FPT.ModelType, plotIn.SPL.CG(I), YPred)
                                                        YPred = CurveFitMath.InverseTransform(plotIn.SPL.CF.FPT.YTransNo, YPred)
                                                        '   Inverse Bias Adjust All Predicted Values
                                                        If (plotIn.SPL.CF.Bias <> 0) Then YPred = CurveFitMath.ApplyBiasTransform(plotIn.SPL.CF.FPT.YTransNo, YPred, plotIn.SPL.CG(I).Sgm2, plotIn.SPL.CG(I).LogSgm2)
                                                        '------------------------------
                                                        .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                                        .Y2Values(J) = YPred
                                                    Case 2
                                                        ComputeFitPoint(FF, plotIn.SPL.CF)
                                                        .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                                        .Y2Values(J) = FF.FVal
                                                    Case 1
                                                        ComputeFunctionOutputs(FF, plotIn.SPL.CF)
                                                        .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                                        .Y2Values(J) = FF.FVal
                                                    Case 3
                                                        ComputeFunctionValues(FF, plotIn.SPL.CF)
                                                        .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                                        .Y2Values(J) = FF.FVal
                                                End Select
                                            ' With FuncType 2, RoutineSet 0 gets the untransformed
                                            ' X and no inverse or bias step is applied. Routine
                                            ' sets 1 and 3 supply YTran instead of FVal as the
                                            ' prediction.
                                            Case 2
                                                .predictedSums(J) = XOrig
                                                Select Case (plotIn.SPL.CF.FPT.RoutineSet)
                                                    Case 0
                                                        ComputeModelValue(XOrig, plotIn.SPL.CF.FPT.ModelType, plotIn.SPL.CG(I), YPred)
                                                        .predictedSums(J) = XOrig
                                                        .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                                        .Y2Values(J) = YPred
                                                    Case 2
                                                        ComputeFitPoint(FF, plotIn.SPL.CF)
                                                        .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                                        .Y2Values(J) = FF.FVal
                                                    Case 1
                                                        ComputeFunctionOutputs(FF, plotIn.SPL.CF)
                                                        .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                                        .Y2Values(J) = FF.YTran
                                                    Case 3
                                                        ComputeFunctionValues(FF, plotIn.SPL.CF)
                                                        .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                                        .Y2Values(J) = FF.YTran
                                                End Select
                                        End Select
                                    Next J
                                    ' Both observed and predicted values widen the running Y
                                    ' range, so the Y axis covers both ends of every residual
                                    ' segment.
                                    Call AxisRangeCalculator.UpdateRange(.validRowsCount, .YValues, plot.Axis(0).Scale, plot.Axis(0).LogBaseId, YMin, YMax)
                                    Call AxisRangeCalculator.UpdateRange(.validRowsCount, .Y2Values, plot.Axis(0).Scale, plot.Axis(0).LogBaseId, YMin, YMax)
                                End With
                            Next I
                        ' Approximations draw residuals to the straight line Intercept + Slope * X
                        ' taken from PAR, and only for groups with at least two summed points.
                        ' Example: intercept 1, slope 2 and X 3 give a predicted value of 7.
                        Case 1
                            '   Approximations

                            '   Pre-Calculated Line Details
                            For I = 1 To plot.PlotData.NumGroups
                                If (PAR(I).Count >= 2) Then
                                    With RL.Series(plot.ResidLine.ID).Groups(I)
                                        .validRowsCount = RL.Series(0).Groups(I).validRowsCount
                                        ReDim .predictedSums(.validRowsCount)
                                        ReDim .YValues(.validRowsCount)
                                        ReDim .Y2Values(.validRowsCount)

                                        For J = 1 To .validRowsCount
                                            .predictedSums(J) = RL.Series(0).Groups(I).predictedSums(J)
                                            .YValues(J) = RL.Series(0).Groups(I).YValues(J)
                                            .Y2Values(J) = PAR(I).Intercept + PAR(I).Slope * .predictedSums(J)
                                        Next J
                                        '------------------------------
                                        Call AxisRangeCalculator.UpdateRange(.validRowsCount, .YValues, plot.Axis(0).Scale, plot.Axis(0).LogBaseId, YMin, YMax)
                                    End With
                                End If
                            Next I
                    End Select
                End If
                '---------------------------------------------------------------------------

                plot.PlotData.N = NumValid
                ' The X log-scale flag and the X data range are recorded on both X axes before
                ' SetAxisRange chooses the plotted range from XMin and XMax.
                plot.PlotData.LogScale(plot.PlotData.iX) = plot.Axis(2).Scale

                plot.Axis(2).Ref.DataMax = XMax
                plot.Axis(2).Ref.DataMin = XMin

                plot.Axis(3).Ref.DataMax = XMax
                plot.Axis(3).Ref.DataMin = XMin

                Call AxisRangeCalculator.SetAxisRange(plot.Axis(2), plot.Axis(3), XMin, XMax)

                '------------------------------------------
                '   Finalize Axis Parameters
                '------------------------------------------
                Call ChartHelpers.ComputeAxisScale(plot.Axis(2))
                Call ChartHelpers.ComputeAxisScale(plot.Axis(3))
                plot.Meta.Max(plot.Meta.iX) = plot.Axis(2).Ref.Maximum
                plot.Meta.Min(plot.Meta.iX) = plot.Axis(2).Ref.Minimum


                '---------------------------------------------------------------------
                '   Calculate and Store Loess Line
                '   (An Iterative Numerical Non-Parametric Curve)
                '---------------------------------------------------------------------
                If ((plot.Loess.Active Or plot.LoessFill.Active) <> 0) Then
                    ' Loess runs on the frequency-expanded points, so a row with frequency 3
                    ' weighs like three rows. Frac is Option1 as a fraction with a floor of 0.01:
                    ' Option1 30 gives 0.3. P is Option2 plus one, and the curve is produced at
                    ' NumCalcs points between the group's scaled X extremes.
                    Dim LSQ_LOESS As Integer
                    Dim Loess_Parameters As RulerReport2.LoessType

                    For I = 1 To plot.PlotData.NumGroups
                        LSQ_LOESS = 0
                        With RL.Series(plot.Loess.ID).Groups(I)
                            With Loess_Parameters
                                .N = RLFP.Series(0).Groups(I).validRowsCount
                                .Frac = plot.Loess.Option1 / 100.0#
                                If (.Frac < 0.01) Then .Frac = 0.01
                                If (.Frac > 99.0#) Then .Frac = 0.99
                                .NumIters = plot.Loess.Option3
                                .P = plot.Loess.Option2 + 1
                                .XMax = XMaxGroup(I)
                                .XMin = XMinGroup(I)
                                .NumIntervals = plot.Loess.NumCalcs
                            End With
                            .validRowsCount = plot.Loess.NumCalcs

                            ' The call fills the series' X and Y arrays and returns a nonzero
                            ' LSQ_LOESS on failure. A failed group is left with zero points, so no
                            ' loess line is drawn for it and its values stay out of the Y range.
                            Call PlotCalculations.BuildLoessIntervals(Loess_Parameters, RLFP.Series(0).Groups(I).predictedSums, RLFP.Series(0).Groups(I).YValues, .predictedSums, .YValues, LSQ_LOESS)

                            If (LSQ_LOESS <> 0) Then
                                .validRowsCount = 0
                            End If

                            Call AxisRangeCalculator.UpdateRange(.validRowsCount, .YValues, plot.Axis(0).Scale, plot.Axis(0).LogBaseId, YMin, YMax)
                        End With
                    Next I
                End If
                '---------------------------------------------------------------------

                '---------------------------------------------------------------------
                '   Calculate and Store Spline Interpolation Line
                '---------------------------------------------------------------------
                If ((plot.Spline.Active Or plot.SplineFill.Active) <> 0) Then
                    ' The spline fit also uses the expanded points and produces NumCalcs points
                    ' per group, with Option1 plus one passed as its third argument. A nonzero
                    ' LSQ_SPLINE empties the group, as for loess.
                    Dim LSQ_SPLINE As Integer
                    For I = 1 To plot.PlotData.NumGroups
                        LSQ_SPLINE = 0
                        With RL.Series(plot.Spline.ID).Groups(I)
                            .validRowsCount = plot.Spline.NumCalcs

                            Call PlotCalculations.FitSmoothCurve(RLFP.Series(0).Groups(I).validRowsCount, .validRowsCount, plot.Spline.Option1 + 1, RLFP.Series(0).Groups(I).predictedSums, RLFP.Series(0).Groups(I).YValues, .predictedSums, .YValues, LSQ_SPLINE)

                            If (LSQ_SPLINE <> 0) Then
                                .validRowsCount = 0
                            End If

                            Call AxisRangeCalculator.UpdateRange(.validRowsCount, .YValues, plot.Axis(0).Scale, plot.Axis(0).LogBaseId, YMin, YMax)
                        End With
                    Next I
                End If
                '---------------------------------------------------------------------

                '---------------------------------------------------------------------------
                '   Calculate Confidence Level Indicator Lines
                '---------------------------------------------------------------------------
                If ((plot.RegLine.Active Or plot.RegFill.Active Or plot.ConfidenceIndividual.Active Or plot.CLIndFill.Active) <> 0) Then
                    ' GRange is the step of an evenly spaced X grid across axis 2's final range.
                    ' XVal starts one step below Minimum, and each pass adds a step first, so
                    ' point 1 lands on Minimum and the last point on Maximum. Example: Minimum 0,
                    ' Maximum 10 and NumCalcs 11 give a step of 1 and points 0 to 10. NumCalcs
                    ' must be 2 or more for the step to be finite.
                    Dim GXX, GRange As Double

                    GRange = (plot.Axis(2).Ref.Maximum - plot.Axis(2).Ref.Minimum) / (plot.ConfidenceIndividual.NumCalcs - 1)

                    XXX.XVal = plot.Axis(2).Ref.Minimum - GRange

                    ' The regression and confidence arrays are sized to NumCalcs for groups with
                    ' points and to zero for empty groups. The grid value in XXX is shared by all
                    ' groups at each step.
                    For I = 1 To plot.PlotData.NumGroups
                        '   Regression Line
                        If (plot.RegLine.ID <> 0) Then
                            With RL.Series(plot.RegLine.ID).Groups(I)
                                If (plot.GroupCount(I) = 0) Then
                                    .validRowsCount = 0
                                Else
                                    .validRowsCount = plot.ConfidenceIndividual.NumCalcs
                                End If

                                ReDim .predictedSums(.validRowsCount)
                                ReDim .YValues(.validRowsCount)
                            End With
                        End If

                        '   Confidence Limits
                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(I)
                            If (plot.GroupCount(I) = 0) Then
                                .validRowsCount = 0
                            Else
                                .validRowsCount = plot.ConfidenceIndividual.NumCalcs
                            End If

                            ReDim .predictedSums(.validRowsCount)
                            ReDim .YValues(.validRowsCount)
                            ReDim .Y2Values(.validRowsCount)
                        End With
                    Next
                    '------------------------------------------------------------------

                    Select Case (plotIn.SPL.GraphicsInitType)

                        '   Pre-Calculated Regression
                        Case 2
                            ' P_V is reallocated at every grid step, so the per-group results of
                            ' the previous step do not carry over. Each pass advances XVal by one
                            ' step and computes the transformed X once for all groups.
                            For I = 1 To plot.ConfidenceIndividual.NumCalcs
                                ReDim XXX.P_V(plot.PlotData.NumGroups)
                                XXX.XVal = XXX.XVal + GRange
                                XXX.XTran = CurveFitMath.ForwardTransform(plotIn.SPL.CF.FPT.XTransNo, XXX.XVal)

                                Select Case (plotIn.SPL.CF.FPT.FuncType)
                                    ' With FuncType 1, RoutineSet 0 predicts at the transformed X
                                    ' and reads Yhat, LCL and UCL per group. The other routine
                                    ' sets supply YRaw, LPL and UPL. In every case the
                                    ' untransformed XVal is stored as the plotted X.
                                    Case 1

                                        For J = 1 To plot.PlotData.NumGroups
                                            If (plot.GroupCount(J) > 0) Then
                                                Select Case (plotIn.SPL.CF.FPT.RoutineSet)
                                                    Case 0
                                                        Call CurveFitMath.ComputePredictions(J, 1, XXX.XTran, XXX, plotIn.SPL.CF, plotIn.SPL.CG(J))

                                                        With RL.Series(plot.RegLine.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.P_V(J).Yhat
                                                        End With

                                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.P_V(J).LCL
                                                            .Y2Values(I) = XXX.P_V(J).UCL
                                                        End With
                                                    Case 2
                                                        ComputeFitPoint(XXX, plotIn.SPL.CF)

                                                        With RL.Series(plot.RegLine.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.YRaw
                                                        End With

                                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.LPL
                                                            .Y2Values(I) = XXX.UPL
                                                        End With
                                                    Case 1
                                                        ComputeFunctionOutputs(XXX, plotIn.SPL.CF)

                                                        With RL.Series(plot.RegLine.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.YRaw
                                                        End With

                                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.LPL
                                                            .Y2Values(I) = XXX.UPL
                                                        End With
                                                    Case 3
                                                        ComputeFunctionValues(XXX, plotIn.SPL.CF)

                                                        With RL.Series(plot.RegLine.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.YRaw
                                                        End With

                                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.LPL
                                                            .Y2Values(I) = XXX.UPL
                                                        End With
                                                End Select
                                            End If
                                        Next J
                                    ' FuncType 2 evaluates every routine set at the untransformed
                                    ' X. For routine sets 1 to 3, XTran is overwritten with XVal
                                    ' and the line takes FVal instead of YRaw.
                                    Case 2
                                        For J = 1 To plot.PlotData.NumGroups
                                            If (plot.GroupCount(J) > 0) Then
                                                Select Case (plotIn.SPL.CF.FPT.RoutineSet)
                                                    Case 0
                                                        Call CurveFitMath.ComputePredictions(J, 1, XXX.XVal, XXX, plotIn.SPL.CF, plotIn.SPL.CG(J))

                                                        With RL.Series(plot.RegLine.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.P_V(J).Yhat
                                                        End With

                                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.P_V(J).LCL
                                                            .Y2Values(I) = XXX.P_V(J).UCL
                                                        End With
                                                    Case 2
                                                        XXX.XTran = XXX.XVal

                                                        ComputeFitPoint(XXX, plotIn.SPL.CF)

                                                        With RL.Series(plot.RegLine.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.FVal
                                                        End With

                                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.LPL
                                                            .Y2Values(I) = XXX.UPL
                                                        End With
                                                    Case 1
                                                        XXX.XTran = XXX.XVal

                                                        ComputeFunctionOutputs(XXX, plotIn.SPL.CF)

                                                        With RL.Series(plot.RegLine.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.FVal
                                                        End With

                                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.LPL
                                                            .Y2Values(I) = XXX.UPL
                                                        End With
                                                    Case 3
                                                        XXX.XTran = XXX.XVal

                                                        ComputeFunctionValues(XXX, plotIn.SPL.CF)

                                                        With RL.Series(plot.RegLine.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.FVal
                                                        End With

                                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                                            .predictedSums(I) = XXX.XVal
                                                            .YValues(I) = XXX.LPL
                                                            .Y2Values(I) = XXX.UPL
                                                        End With
                                                End Select
                                            End If
                                        Next J
                                End Select
                            Next I
                        ' Approximations draw the PAR line with a band of half the root mean
                        ' squared error on each side. Example: MSE 4 gives Std 1, so a fitted
                        ' value of 10 yields limits 9 and 11. With FuncType 1, the grid X is first
                        ' put through transform 6, and that value is both evaluated and stored as
                        ' the plotted X.
                        Case 1
                            '   Parameters were Estimated to obtain Regression Lines
                            For I = 1 To plot.ConfidenceIndividual.NumCalcs
                                Dim Std As Double
                                Dim YFit As Double
                                ReDim XXX.P_V(plot.PlotData.NumGroups)
                                XXX.XVal = XXX.XVal + GRange

                                XXX.XTran = CurveFitMath.ForwardTransform(6, XXX.XVal)

                                If (plotIn.SPL.CF.FPT.FuncType = 1) Then
                                    GXX = XXX.XTran
                                Else
                                    GXX = XXX.XVal
                                End If

                                For J = 1 To plot.PlotData.NumGroups
                                    Std = Math.Sqrt(PAR(J).MSE) / 2.0#
                                    YFit = PAR(J).Intercept + PAR(J).Slope * GXX

                                    With RL.Series(plot.RegLine.ID).Groups(J)
                                        .predictedSums(I) = GXX
                                        .YValues(I) = YFit
                                    End With

                                    With RL.Series(plot.ConfidenceIndividual.ID).Groups(J)
                                        .predictedSums(I) = GXX
                                        .YValues(I) = YFit - Std
                                        .Y2Values(I) = YFit + Std
                                    End With
                                Next J
                            Next I
                            '-------------------------------------------------------------
                    End Select

                    ' After either method, each group with points gets its count set to NumCalcs.
                    ' The running Y range is then widened by the line and by both limits, but only
                    ' for items that will be shown.
                    For I = 1 To plot.PlotData.NumGroups
                        If (plot.GroupCount(I) > 0) Then
                            If ((plot.RegLine.Active Or plot.RegFill.Active) <> 0) Then
                                With RL.Series(plot.RegLine.ID).Groups(I)
                                    .validRowsCount = plot.ConfidenceIndividual.NumCalcs
                                    Call AxisRangeCalculator.UpdateRange(.validRowsCount, .YValues, plot.Axis(0).Scale, plot.Axis(0).LogBaseId, YMin, YMax)
                                End With
                            End If

                            If ((plot.ConfidenceIndividual.Active Or plot.CLIndFill.Active) <> 0) Then
                                With RL.Series(plot.ConfidenceIndividual.ID).Groups(I)
                                    .validRowsCount = plot.ConfidenceIndividual.NumCalcs
                                    Call AxisRangeCalculator.UpdateRange(.validRowsCount, .YValues, plot.Axis(0).Scale, plot.Axis(0).LogBaseId, YMin, YMax)
                                    Call AxisRangeCalculator.UpdateRange(.validRowsCount, .Y2Values, plot.Axis(0).Scale, plot.Axis(0).LogBaseId, YMin, YMax)
                                End With
                            End If
                        End If
                    Next
                End If
                '---------------------------------------------------------------------------

                plot.Axis(0).Ref.DataMax = YMax
                plot.Axis(0).Ref.DataMin = YMin
                plot.Axis(1).Ref.DataMax = YMax
                plot.Axis(1).Ref.DataMin = YMin

                Call ChartAxisHelpers.SetAxisVisibility(plot)

                plot.PlotData.LogScale(plot.PlotData.iY) = plot.Axis(0).Scale

                Call AxisRangeCalculator.SetAxisRange(plot.Axis(0), plot.Axis(1), YMin, YMax)

                If (worker.CancellationPending = True) Then
                    Exit Sub
                End If

                '--------------------------
                ReDim Preserve PlotArray(NumValid)

                ' Label texts are built from plotIn.SPL here and cleared again after drawing.
                Call ChartHelpers.BuildLabelText(plot.Axis(2).Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Axis(3).Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Axis(0).Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Axis(1).Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title1(2), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title2(2), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title1(3), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title2(3), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title1(0), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title2(0), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title1(1), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title2(1), plotIn.SPL)

                For I = 1 To plot.Labs.NumComments
                    Call ChartHelpers.BuildLabelText(plot.Labs.Comments(I), plotIn.SPL)
                Next
                Call ChartHelpers.BuildLabelText(plot.Legend.Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Legend.Label2, plotIn.SPL)

                If (worker.CancellationPending = True) Then
                    Exit Sub
                End If

                ' The Y scales are finalized only now, after every series has widened YMin and
                ' YMax. Meta records the final Y limits for the pixel mapping.
                Call ChartHelpers.ComputeAxisScale(plot.Axis(0))
                Call ChartHelpers.ComputeAxisScale(plot.Axis(1))

                plot.Meta.Max(plot.Meta.iY) = plot.Axis(0).Ref.Maximum
                plot.Meta.Min(plot.Meta.iY) = plot.Axis(0).Ref.Minimum

                '------------------------------------------
                '   X-Axis Title/Sub Title
                '------------------------------------------
                MetaSubTitle = ""
                '-----------------------------------------
                '   Find Origin of Intersecting Axes Scales
                '-----------------------------------------
                Call LineRenderer.LayoutTickLabels(plot.Axis(0), gr, 0.0#)
                Call LineRenderer.LayoutTickLabels(plot.Axis(1), gr, 0.0#)
                Call LineRenderer.LayoutTickLabels(plot.Axis(3), gr, 0.0#)
                Call LineRenderer.LayoutTickLabels(plot.Axis(2), gr, 0.0#)
                '------------------------------------------
                '   Initialize Extra Line Array Structure
                '------------------------------------------
                Call AxisRangeCalculator.InitExtraLines(plot.NumExtraLines, plot.ExtraLines, plot.ExtraLineAddEnds, plot.GridLine1(0), plot.GridLine2(0), plot.GridLine1(1), plot.GridLine2(1))

                '------------------------------------------
                '   Determine Legend Parameters
                '------------------------------------------
                Dim LegendFlag As Boolean

                ' LegendFlag turns on when a line type is active and its legend slot is shown;
                ' TLab slots 1 to 8 map to the line types in the order listed. The confidence
                ' entry also needs NoCI = 0. The flags are integers, so And is bitwise: Active 1
                ' with Show 1 gives a nonzero result.
                LegendFlag = False
                If ((plot.RegLine.Active And plot.Legend.TLab(1).Show) <> 0) Then LegendFlag = True
                If ((plot.ResidLine.Active And plot.Legend.TLab(2).Show) <> 0) Then LegendFlag = True
                If ((plotIn.SPL.CF.FPT.NoCI = 0) AndAlso ((plot.ConfidenceIndividual.Active And plot.Legend.TLab(3).Show) <> 0)) Then LegendFlag = True
                If ((plot.Loess.Active And plot.Legend.TLab(4).Show) <> 0) Then LegendFlag = True
                If ((plot.Spline.Active And plot.Legend.TLab(5).Show) <> 0) Then LegendFlag = True
                If ((plot.ConnLine.Active And plot.Legend.TLab(6).Show) <> 0) Then LegendFlag = True
                If ((plot.MeanLineVert.Active And plot.Legend.TLab(7).Show) <> 0) Then LegendFlag = True
                If ((plot.MeanLineHort.Active And plot.Legend.TLab(8).Show) <> 0) Then LegendFlag = True

                NumLinesOn = 0
                ' Extra lines and symbols that are counted as active also force a legend.
                Call LegendLayout.CountActiveLines(NumLinesOn, plot.NumLines, plot.Legend, plot.ExtraLines, plot.Line)
                Call LegendLayout.CountActiveSymbols(NumLinesOn, plot.Legend, plot.ExtraSymbols)

                If (NumLinesOn > 0) Then LegendFlag = True


                '   Legend Groups
                If (plotIn.SPL.IndPlots = 0) Then
                    For Group = 1 To MaxNumGroupsReformatted
                        plot.Legend.GLab(Group).ShowGroup = True
                    Next
                    Call LegendLayout.UpdateLegendVisibility(plot.PlotData.NumGroups, LegendFlag, plot.Legend)
                Else
                    For Group = 1 To MaxNumGroupsReformatted
                        plot.Legend.GLab(Group).ShowGroup = (RL.Series(0).Groups(Group).validRowsCount > 0)
                    Next
                    Call LegendLayout.UpdateLegendVisibility(1, LegendFlag, plot.Legend)
                End If
                '---------------------------------------

                ' Determine Legend Formatting
                Call LegendLayout.LayoutLegendSections(1, plot.Legend, gr)

                ' Determine Plotting Arrangement of Legend/Grid with respect to the Extra Line Groups
                Call LegendLayout.DrawScatterLegendEntries(1, plot, gr)

                ' Entry is reallocated from NumEntries as it stands after the first pass, with ten
                ' spare slots, before the second pass runs.
                ReDim plot.Legend.Entry(plot.Legend.NumEntries + 10)

                Call LegendLayout.DrawScatterLegendEntries(2, plot, gr)

                ' Determine PD Plotting Rectangle
                Call LegendLayout.ArrangeLegend(plot.PlotData.DataWidth, plot.PlotData.DataHeight, plot.Legend)

                If (worker.CancellationPending = True) Then
                    Exit Sub
                End If

                '---------------------------------------
                '   Add PlotDiagram Data
                Call AxisGeometry.AddPlotDiagram(plot, gr)

                '-----------------------
                '   Draw Background Fill
                If (plot.PlotData.ShowBackgroundFill <> 0) Then
                    ' The background fill and frame span the whole drawing, from 0 to RightEdge
                    ' and from 0 to Bottom. They are drawn before the paint list, so every later
                    ' item paints over them.
                    Call LineRenderer.FillLegendArea(plot.PlotData.BackgroundTransparency, plot.PlotData.BackgroundFill, 0, plot.Meta.RightEdge, 0, plot.Meta.Bottom, gr)
                End If

                '   Draw Background Frame
                If (plot.PlotData.ShowBackgroundFrame <> 0) Then
                    Call LineRenderer.DrawLegendFrame(plot.PlotData.BackgroundFrame, 0, plot.Meta.RightEdge, 0, plot.Meta.Bottom, gr)
                End If

                '------------------------------------------
                '   Find Area to Fill with Interior Fill
                '------------------------------------------
                Dim LeftEdge As Integer
                Dim TopEdge As Integer
                Dim RightEdge As Integer
                Dim BottomEdge As Integer

                ' The interior area reaches past each axis location by an iExtend amount: AxisLoc
                ' 0 and 1 give left and right, and AxisLoc 2 and 3 give top and bottom. Example:
                ' AxisLoc(0) 100 with iExtend(0) 5 gives LeftEdge 95.
                LeftEdge = plot.Meta.AxisLoc(0) - plot.Meta.iExtend(0)
                RightEdge = plot.Meta.AxisLoc(1) + plot.Meta.iExtend(1)
                TopEdge = plot.Meta.AxisLoc(2) - plot.Meta.iExtend(3)
                BottomEdge = plot.Meta.AxisLoc(3) + plot.Meta.iExtend(2)

                If (plot.PlotData.ShowInteriorFill <> 0) Then
                    Call LineRenderer.FillLegendArea(plot.PlotData.InteriorTransparency, plot.PlotData.InteriorFill, LeftEdge, RightEdge, TopEdge, BottomEdge, gr)
                End If

                '------------------------------------------
                '   Determine Meta File Translation Parameters
                '------------------------------------------
                Call AxisGeometry.ComputeSlopeIntercept(plot.Meta.Min(plot.Meta.iY), plot.Meta.Max(plot.Meta.iY), plot.Meta.AxisLoc(3), plot.Meta.AxisLoc(2), plot.Meta.Intercept(plot.Meta.iY), plot.Meta.Slope(plot.Meta.iY))
                Call AxisGeometry.ComputeSlopeIntercept(plot.Meta.Min(plot.Meta.iX), plot.Meta.Max(plot.Meta.iX), plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.Intercept(plot.Meta.iX), plot.Meta.Slope(plot.Meta.iX))

                plot.Axis(3).Intercept = plot.Meta.Intercept(plot.Meta.iX)
                plot.Axis(3).Slope = plot.Meta.Slope(plot.Meta.iX)
                plot.Axis(2).Intercept = plot.Meta.Intercept(plot.Meta.iX)
                plot.Axis(2).Slope = plot.Meta.Slope(plot.Meta.iX)

                plot.Axis(0).Intercept = plot.Meta.Intercept(plot.Meta.iY)
                plot.Axis(0).Slope = plot.Meta.Slope(plot.Meta.iY)
                plot.Axis(1).Intercept = plot.Meta.Intercept(plot.Meta.iY)
                plot.Axis(1).Slope = plot.Meta.Slope(plot.Meta.iY)

                If (worker.CancellationPending = True) Then
                    Exit Sub
                End If

                ' These part -1 calls run once for all four axes ahead of the paint loop. The
                ' paint loop then draws numbered parts such as lines, ticks and grids separately.
                Call LineRenderer.DrawAxisPart(-1, plot.Axis(0), plot.Meta, gr)
                Call LineRenderer.DrawAxisPart(-1, plot.Axis(1), plot.Meta, gr)
                Call LineRenderer.DrawAxisPart(-1, plot.Axis(2), plot.Meta, gr)
                Call LineRenderer.DrawAxisPart(-1, plot.Axis(3), plot.Meta, gr)


                '------------------------------------------
                '   Paint the plot items in the selected order
                '------------------------------------------
                Call AxisRangeCalculator.GetPaintOrder(1, LineBoxLen, LineBox)

                For I = 0 To plot.NumPaintListBoxOrder
                    If (worker.CancellationPending = True) Then
                        Exit Sub
                    End If

                    J = LineBox(plot.PaintListBoxOrder(I))

                    Select Case J
                        Case 48 'Legend
                            If (plot.Legend.ShowLegend <> 0) Then
                                '----------------------------------
                                '   Add Legend Data
                                Call LegendLayout.DrawScatterLegend(plot, gr)
                            End If

                        ' Items 5, 4, 6 and 2 draw the X axes (2 and 3), and items 8, 7, 9 and 3
                        ' draw the Y axes (0 and 1). An axis line is drawn only when its
                        ' Line.Active is exactly 1.
                        Case 5 '   Tick Labels
                            If (plot.Axis(2).Ref.Active <> 0) Then
                                Call AxisGeometry.DrawTickLabels(plot.Axis(2), gr)
                            End If

                            If (plot.Axis(3).Ref.Active <> 0) Then
                                Call AxisGeometry.DrawTickLabels(plot.Axis(3), gr)
                            End If

                        Case 4 '   Axis Line(s) 
                            If (plot.Axis(2).Line.Active = 1) Then
                                Call LineRenderer.DrawAxisPart(4, plot.Axis(2), plot.Meta, gr)
                            End If

                            If (plot.Axis(3).Line.Active = 1) Then
                                Call LineRenderer.DrawAxisPart(4, plot.Axis(3), plot.Meta, gr)
                            End If

                        Case 6 '   Axis Ticks
                            FILLFLAG = False

                            If (plot.Axis(2).TickMajor.Active <> 0) Then FILLFLAG = True
                            If (plot.Axis(2).TickMinor.Active <> 0) Then FILLFLAG = True
                            If (FILLFLAG = True) Then
                                Call LineRenderer.DrawAxisPart(6, plot.Axis(2), plot.Meta, gr)
                            End If

                            FILLFLAG = False
                            If (plot.Axis(3).TickMajor.Active <> 0) Then FILLFLAG = True
                            If (plot.Axis(3).TickMinor.Active <> 0) Then FILLFLAG = True

                            Call LineRenderer.DrawAxisPart(6, plot.Axis(3), plot.Meta, gr)

                        ' Axis 3's grid is drawn only when axis 2 has no active grid, so at most
                        ' one X grid set appears. The extra lines with first argument 3 are drawn
                        ' after the grid in every case.
                        Case 2 '   Grid Lines
                            FILLFLAG = False
                            If (plot.Axis(2).GridMajor.Active <> 0) Then FILLFLAG = True
                            If (plot.Axis(2).GridMinor.Active <> 0) Then FILLFLAG = True
                            If (FILLFLAG = True) Then
                                Call LineRenderer.DrawAxisPart(2, plot.Axis(2), plot.Meta, gr)
                            End If
                            '
                            If (FILLFLAG = False) Then
                                If (plot.Axis(3).GridMajor.Active <> 0) Then FILLFLAG = True
                                If (plot.Axis(3).GridMinor.Active <> 0) Then FILLFLAG = True
                                If (FILLFLAG = True) Then
                                    Call LineRenderer.DrawAxisPart(2, plot.Axis(3), plot.Meta, gr)
                                End If
                            End If

                            With plot
                                Call LineRenderer.DrawExtraLines(3, .Meta, .NumExtraLines, .ExtraLines, .ExtraLineAddEnds, .Axis(0), .Axis(2), gr)
                            End With

                        Case 8 '   Tick Labels
                            If (plot.Axis(0).Ref.Active <> 0) Then
                                Call AxisGeometry.DrawTickLabels(plot.Axis(0), gr)
                            End If

                            If (plot.Axis(1).Ref.Active <> 0) Then
                                Call AxisGeometry.DrawTickLabels(plot.Axis(1), gr)
                            End If

                        Case 7 '   Axis Line(s) 
                            If (plot.Axis(0).Line.Active = 1) Then
                                Call LineRenderer.DrawAxisPart(7, plot.Axis(0), plot.Meta, gr)
                            End If

                            If (plot.Axis(1).Line.Active = 1) Then
                                Call LineRenderer.DrawAxisPart(7, plot.Axis(1), plot.Meta, gr)
                            End If

                        Case 9 '   Axis Ticks
                            FILLFLAG = False
                            If (plot.Axis(0).TickMajor.Active <> 0) Then FILLFLAG = True
                            If (plot.Axis(0).TickMinor.Active <> 0) Then FILLFLAG = True
                            If (FILLFLAG = True) Then
                                Call LineRenderer.DrawAxisPart(9, plot.Axis(0), plot.Meta, gr)
                            End If

                            FILLFLAG = False
                            If (plot.Axis(1).TickMajor.Active <> 0) Then FILLFLAG = True
                            If (plot.Axis(1).TickMinor.Active <> 0) Then FILLFLAG = True
                            If (FILLFLAG = True) Then
                                Call LineRenderer.DrawAxisPart(9, plot.Axis(1), plot.Meta, gr)
                            End If

                        ' The Y grid follows the same rule with axes 0 and 1, and the extra lines
                        ' with first argument 5 follow it.
                        Case 3 '   Grid Lines
                            FILLFLAG = False
                            If (plot.Axis(0).GridMajor.Active <> 0) Then FILLFLAG = True
                            If (plot.Axis(0).GridMinor.Active <> 0) Then FILLFLAG = True
                            If (FILLFLAG = True) Then
                                Call LineRenderer.DrawAxisPart(3, plot.Axis(0), plot.Meta, gr)
                            End If
                            '
                            If (FILLFLAG = False) Then
                                If (plot.Axis(1).GridMajor.Active <> 0) Then FILLFLAG = True
                                If (plot.Axis(1).GridMinor.Active <> 0) Then FILLFLAG = True
                                If (FILLFLAG = True) Then
                                    Call LineRenderer.DrawAxisPart(3, plot.Axis(1), plot.Meta, gr)
                                End If
                            End If

                            With plot
                                Call LineRenderer.DrawExtraLines(5, .Meta, .NumExtraLines, .ExtraLines, .ExtraLineAddEnds, .Axis(0), .Axis(2), gr)
                            End With

                        Case 44 'Lines
                            If (plot.NumLines > 0) Then
                                Call LineRenderer.DrawActiveLines(False, plot.NumLines, plot.Line, plot.Meta, plot.Axis(0), plot.Axis(2), gr)
                            End If

                        Case 45 'Line Labels and Arrows
                            If (plot.ExtraSymbols.NumRefs > 0) Then
                                ChartHelpers.DrawExtraSymbols(plot, gr)
                            End If

                        Case 37  'Symbols
                            If (plotIn.SPL.RadiusVar > 0) Then
                                If ((plot.PlotData.ZMax - plot.PlotData.ZMin) = 0.0#) Then
                                    plot.PlotData.ZMax = 0.0#
                                    plot.PlotData.ZMin = 100.0#
                                Else
                                    ' Symbol size maps the Z range linearly onto RadiusPctMin to
                                    ' RadiusPctMax. Example: percents 20 to 80 with Z from 0 to 10
                                    ' give Slope 6 and Intercept 20, so Z 5 draws at size 50.
                                    ' Points without a Z, and plots without a radius variable, use
                                    ' 100.
                                    Slope = (plot.Symbols.RadiusPctMax - plot.Symbols.RadiusPctMin) / (plot.PlotData.ZMax - plot.PlotData.ZMin)
                                    Intercept = plot.Symbols.RadiusPctMin - (Slope * plot.PlotData.ZMin)
                                End If
                            End If

                            If (plot.Symbols.ShowSymbols = 1) Then

                                For GroupNum = 1 To plot.PlotData.NumGroups
                                    With RL.Series(0).Groups(GroupNum)
                                        For N = 1 To .validRowsCount
                                            FILLFLAG = True
                                            ' Points outside the final axis 3 X range or axis 0 Y
                                            ' range are skipped, not clipped. A kept point's pixel
                                            ' X comes from axis 2's mapping, which equals axis
                                            ' 3's.
                                            If (AxisRangeCalculator.IsWithin(.predictedSums(N), plot.Axis(3).Ref.Minimum, plot.Axis(3).Ref.Maximum) = False) Then FILLFLAG = False
                                            If (AxisRangeCalculator.IsWithin(.YValues(N), plot.Axis(0).Ref.Minimum, plot.Axis(0).Ref.Maximum) = False) Then FILLFLAG = False

                                            If (FILLFLAG = True) Then
                                                Xp = AxisGeometry.ToPixel(.predictedSums(N), .predictedSums(N), plot.Axis(2).Intercept, plot.Axis(2).Slope)

                                                Yp = AxisGeometry.ToPixel(.YValues(N), .YValues(N), plot.Axis(0).Intercept, plot.Axis(0).Slope)

                                                If (plotIn.SPL.RadiusVar > 0) Then
                                                    If (Not (.ZValues(N) = -1.7E+308)) Then
                                                        PtXSize = CInt((.ZValues(N) * Slope) + Intercept)
                                                    Else
                                                        PtXSize = 100
                                                    End If
                                                Else
                                                    PtXSize = 100
                                                End If

                                                Call LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(GroupNum, plot.Symbols), Xp, Yp, PtXSize, gr)

                                                ' A data label is drawn as a second symbol whose
                                                ' shape is set to -1000 and whose text is the
                                                ' point's label. The original shape is saved first:
                                                ' a shape of -1 puts the label on the point.
                                                ' Otherwise the label is shifted right by Radius
                                                ' times PcntSize over 50; for example, radius 4 at
                                                ' 100 percent gives 8.
                                                If (plotIn.SPL.DataLabelVar > 0) Then
                                                    Sym = LineRenderer.GetCurrentSymbol(GroupNum, plot.Symbols)
                                                    SHAP = Sym.Shape.Value
                                                    Sym.Shape.Value = -1000
                                                    Sym.Shape.Text = .Labels(N)

                                                    RadChg = (1.0F * Sym.Radius * Sym.PcntSize) / 50.0F
                                                    If (SHAP = -1) Then RadChg = 0.0#

                                                    Call LineRenderer.DrawSymbol(Sym, CSng(Xp + RadChg), Yp, PtXSize, gr)
                                                End If
                                            End If
                                        Next N
                                    End With
                                Next GroupNum
                            End If

                        ' Data bars, lines and ticks are drawn by RenderScatterPlot from
                        ' PlotArray. It receives the item code J to tell the three kinds apart,
                        ' and it is called only when at least one of the four entries of that kind
                        ' is active.
                        Case 24  'Data Bar Plotting
                            FILLFLAG = False

                            If (plot.DataBar(0).Active <> 0) Then FILLFLAG = True
                            If (plot.DataBar(1).Active <> 0) Then FILLFLAG = True
                            If (plot.DataBar(2).Active <> 0) Then FILLFLAG = True
                            If (plot.DataBar(3).Active <> 0) Then FILLFLAG = True
                            If (FILLFLAG = True) Then
                                Call RenderScatterPlot(J, PlotArray, plot, gr, worker)
                            End If

                        Case 25  'Data Line Plotting
                            FILLFLAG = False
                            If (plot.DataLine(0).Active <> 0) Then FILLFLAG = True
                            If (plot.DataLine(1).Active <> 0) Then FILLFLAG = True
                            If (plot.DataLine(2).Active <> 0) Then FILLFLAG = True
                            If (plot.DataLine(3).Active <> 0) Then FILLFLAG = True

                            If (FILLFLAG = True) Then
                                Call RenderScatterPlot(J, PlotArray, plot, gr, worker)
                            End If

                        Case 26  'Data Tick Plotting
                            FILLFLAG = False
                            If (plot.DataTick(0).Active <> 0) Then FILLFLAG = True
                            If (plot.DataTick(1).Active <> 0) Then FILLFLAG = True
                            If (plot.DataTick(2).Active <> 0) Then FILLFLAG = True
                            If (plot.DataTick(3).Active <> 0) Then FILLFLAG = True

                            If (FILLFLAG = True) Then
                                Call RenderScatterPlot(J, PlotArray, plot, gr, worker)
                            End If

                        ' Each residual is one segment at the point's X, from the observed Y to
                        ' the predicted Y2. Only groups with a nonzero GroupCount are drawn.
                        Case 27  'Residual Line Plotting
                            If (plot.ResidLine.Active <> 0) Then
                                For GroupNum = 1 To plot.PlotData.NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        LineFmt = LineRenderer.GetLineFormat(GroupNum, plot.ResidLine.Line, plot.Symbols)
                                        With RL.Series(plot.ResidLine.ID).Groups(GroupNum)
                                            For K = 1 To .validRowsCount
                                                Call LineRenderer.DrawResidualSegment(.predictedSums(K), .predictedSums(K), .YValues(K), .Y2Values(K), LineFmt, plot.Meta, gr)
                                            Next K
                                        End With
                                    End If
                                Next GroupNum
                            End If

                        ' The regression line and its fill both read the series under RegLine.ID,
                        ' because RegFill shares that ID. The fill is clipped to the axis in its
                        ' FillDirection.
                        Case 28 'Regression Line Plotting
                            If (plot.RegLine.Active <> 0) Then
                                For GroupNum = 1 To plot.PlotData.NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.RegLine.ID).Groups(GroupNum)
                                            Call LineRenderer.DrawCurveWithArrows(1, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetLineFormat(GroupNum, plot.RegLine.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum
                            End If

                        Case 12 'Regression Line Fill Plotting
                            If (plot.RegFill.Active <> 0) Then
                                For GroupNum = 1 To plot.PlotData.NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.RegLine.ID).Groups(GroupNum)
                                            Call LineRenderer.ClipPolygonToAxis(plot.RegFill.FillDirection, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetFillFormat(GroupNum, plot.RegFill, plot.RegLine.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If

                        Case 35  'Confidence Level Indicator Lines
                            ' The confidence lines draw the lower limits from YValues and the
                            ' upper limits from Y2Values with one line format. Like the fill, they
                            ' require NoCI = 0.
                            If ((plot.ConfidenceIndividual.Active And (plotIn.SPL.CF.FPT.NoCI = 0)) <> 0) Then
                                For GroupNum = 1 To RL.Series(plot.ConfidenceIndividual.ID).NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.ConfidenceIndividual.ID).Groups(GroupNum)
                                            Call LineRenderer.DrawCurveWithArrows(1, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetLineFormat(GroupNum, plot.ConfidenceIndividual.Line, plot.Symbols), plot.Meta, gr)
                                            Call LineRenderer.DrawCurveWithArrows(1, .validRowsCount, .predictedSums, .Y2Values, LineRenderer.GetLineFormat(GroupNum, plot.ConfidenceIndividual.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If

                        Case 15  'Confidence Level Indicator Fill Plotting
                            ' CLIndFill.ID equals ConfidenceIndividual.ID, so the band fills
                            ' between the same lower and upper limit arrays.
                            If ((plot.CLIndFill.Active And (plotIn.SPL.CF.FPT.NoCI = 0)) <> 0) Then
                                For GroupNum = 1 To RL.Series(plot.CLIndFill.ID).NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.CLIndFill.ID).Groups(GroupNum)
                                            Call LineRenderer.DrawBand(.validRowsCount, .predictedSums, .YValues, .Y2Values, LineRenderer.GetFillFormat(GroupNum, plot.CLIndFill, plot.ConfidenceIndividual.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If

                        Case 38 ' Mean Line (Vertical)
                            ' Mean lines read each group's PAR directly. They appear only for
                            ' groups whose GroupCount and summed-point Count are both above zero.
                            ' Mode 0 draws against axis 2 and mode 1 against axis 0.
                            If (plot.MeanLineVert.Active <> 0) Then
                                For GroupNum = 1 To plot.PlotData.NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        If (PAR(GroupNum).Count > 0) Then
                                            Call LineRenderer.DrawReferenceLine(0, GroupNum, PAR(GroupNum), plot.MeanLineVert, plot.Meta, plot.Axis(2), plot.Symbols, gr)
                                        End If
                                    End If
                                Next GroupNum
                            End If

                        Case 39 ' Mean Line (Horizontal)
                            If (plot.MeanLineHort.Active <> 0) Then
                                For GroupNum = 1 To plot.PlotData.NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        If (PAR(GroupNum).Count > 0) Then
                                            Call LineRenderer.DrawReferenceLine(1, GroupNum, PAR(GroupNum), plot.MeanLineHort, plot.Meta, plot.Axis(0), plot.Symbols, gr)
                                        End If
                                    End If
                                Next GroupNum
                            End If

                            '******************************************************************
                        Case 41 'Loess Line Plotting
                            ' The loess line and its fill share the series under Loess.ID. A group
                            ' whose fit failed holds zero points there.
                            If (plot.Loess.Active <> 0) Then
                                For GroupNum = 1 To RL.Series(plot.Loess.ID).NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.Loess.ID).Groups(GroupNum)
                                            Call LineRenderer.DrawCurveWithArrows(1, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetLineFormat(GroupNum, plot.Loess.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If

                        Case 18 'Loess Line Fill Plotting
                            If (plot.LoessFill.Active <> 0) Then
                                For GroupNum = 1 To RL.Series(plot.Loess.ID).NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.Loess.ID).Groups(GroupNum)
                                            Call LineRenderer.ClipPolygonToAxis(plot.LoessFill.FillDirection, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetFillFormat(GroupNum, plot.LoessFill, plot.Loess.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If
                            '******************************************************************

                            '******************************************************************
                        Case 43 'Spline Interpolation Line Plot
                            If (plot.Spline.Active <> 0) Then
                                For GroupNum = 1 To RL.Series(plot.Spline.ID).NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.Spline.ID).Groups(GroupNum)
                                            Call LineRenderer.DrawCurveWithArrows(1, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetLineFormat(GroupNum, plot.Spline.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If

                        Case 20 'Spline Interpolation Line Fill Plot
                            If (plot.SplineFill.Active <> 0) Then
                                For GroupNum = 1 To RL.Series(plot.Spline.ID).NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.Spline.ID).Groups(GroupNum)
                                            Call LineRenderer.ClipPolygonToAxis(plot.SplineFill.FillDirection, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetFillFormat(GroupNum, plot.SplineFill, plot.Spline.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If
                            '******************************************************************

                        Case 23 'Connect Points Line Plotting
                            ' The connect-point line and its fill both use the ordered copy built
                            ' earlier under ConnLine.ID.
                            If (plot.ConnLine.Active <> 0) Then
                                For GroupNum = 1 To RL.Series(plot.ConnLine.ID).NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.ConnLine.ID).Groups(GroupNum)
                                            Call LineRenderer.DrawCurveWithArrows(1, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetLineFormat(GroupNum, plot.ConnLine.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If

                        Case 11 'Connect Points Line Fill Plotting
                            If (plot.ConnFill.Active <> 0) Then
                                For GroupNum = 1 To RL.Series(plot.ConnLine.ID).NumGroups
                                    If (plot.GroupCount(GroupNum) > 0) Then
                                        With RL.Series(plot.ConnLine.ID).Groups(GroupNum)
                                            Call LineRenderer.ClipPolygonToAxis(plot.ConnFill.FillDirection, .validRowsCount, .predictedSums, .YValues, LineRenderer.GetFillFormat(GroupNum, plot.ConnFill, plot.ConnLine.Line, plot.Symbols), plot.Meta, gr)
                                        End With
                                    End If
                                Next GroupNum

                                If (worker.CancellationPending = True) Then
                                    Exit Sub
                                End If
                            End If

                        Case 0  'Title Placement
                            ' Titles for the X sides (2 and 3) are placed across the horizontal
                            ' axis span. Titles for the Y sides (0 and 1) are drawn along the
                            ' vertical span between AxisLoc 2 and 3.
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title1(2), 2, plot.Labs.Title1(2), gr)
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title2(2), 2, plot.Labs.Title2(2), gr)
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title1(3), 3, plot.Labs.Title1(3), gr)
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title2(3), 3, plot.Labs.Title2(3), gr)
                            Call ChartHelpers.DrawTitle(plot.Meta.Title1(0), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.Labs.Title1(0), gr)
                            Call ChartHelpers.DrawTitle(plot.Meta.Title2(0), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.Labs.Title2(0), gr)
                            Call ChartHelpers.DrawTitle(plot.Meta.Title1(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 1, plot.Labs.Title1(1), gr)
                            Call ChartHelpers.DrawTitle(plot.Meta.Title2(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 1, plot.Labs.Title2(1), gr)

                        Case 1  'Axis Label Placement
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLabelLoc(2), 2, plot.Axis(2).Label, gr)
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLabelLoc(3), 3, plot.Axis(3).Label, gr)
                            Call ChartHelpers.DrawTitle(plot.Meta.AxisLabelLoc(0), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.Axis(0).Label, gr)
                            Call ChartHelpers.DrawTitle(plot.Meta.AxisLabelLoc(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 1, plot.Axis(1).Label, gr)

                        Case 46 ' Comments Placement/Print
                            ' Each comment is drawn against axes 0 and 3, and FILLFLAG is cleared
                            ' before every one.
                            For K = 1 To plot.Labs.NumComments
                                FILLFLAG = False
                                Call LineRenderer.DrawValueLabel(FILLFLAG, plot.Labs.Comments(K), plot.Axis(0), plot.Axis(3), plot.Meta, gr)
                            Next K
                    End Select
                Next
            End Using
        End Using


        '   Graph is Plotted / Cleanup
        Call ChartHelpers.ClearLabelText(plot.Axis(2).Label)
        ' The cleanup mirrors every BuildLabelText call above, including the comments and both
        ' legend labels. It runs after both Using blocks have closed the Graphics object and the
        ' metafile.
        Call ChartHelpers.ClearLabelText(plot.Axis(3).Label)
        Call ChartHelpers.ClearLabelText(plot.Axis(0).Label)
        Call ChartHelpers.ClearLabelText(plot.Axis(1).Label)
        Call ChartHelpers.ClearLabelText(plot.Labs.Title1(2))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title2(2))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title1(3))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title2(3))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title1(0))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title2(0))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title1(1))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title2(1))

        Dim M As Integer
        For M = 1 To plot.Labs.NumComments
            Call ChartHelpers.ClearLabelText(plot.Labs.Comments(M))
        Next M

        Call ChartHelpers.ClearLabelText(plot.Legend.Label)
        Call ChartHelpers.ClearLabelText(plot.Legend.Label2)
    End Sub
End Module
End Namespace

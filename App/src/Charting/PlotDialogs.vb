' Builds and renders three kinds of chart from numeric rows: histograms, probability plots and
' cluster dendrograms. ShowHistogram and ShowProbabilityPlot copy the values into 1-based
' PlotArrayType arrays and fill a SpInParmsType with labels and settings. They then hand off to
' HullPlotting or ProbPlotConverter for drawing. RenderClusterPlot works from a merge matrix and
' merge heights, turning leaf ids into vertical positions and heights into negated horizontal
' positions. It draws into a metafile and returns the file name. GetSubtypeCaption supplies the
' probability plot's subtitle text.
Namespace Charting
Module PlotDialogs
    Public Sub ShowHistogram(ByVal XGridValues As String, ByRef InString As String, ByVal EditInteractive As Integer, ByVal PlotSubType As Integer, ByRef FileNameCount As Integer, ByRef MetafileName() As String, ByRef NumRows As Integer, ByRef Data() As Double, ByVal PlotTitle As String, ByRef XLabelName As String, ByRef e_rtb As Object)
        Dim SPL As New ChartStructures.SpInParmsType
        ' Nothing happens for zero or negative NumRows, so FileNameCount and MetafileName stay
        ' unchanged.
        If (NumRows > 0) Then
            'This is used for HIstogram and BarChart with Data set to X
            SPL.Labels.T = PlotTitle
            SPL.Labels.X = XLabelName
            SPL.Labels.XVar = XLabelName
            SPL.NumGroups = 1
            SPL.NumRows = NumRows
            ReDim SPL.GroupName(SPL.NumGroups)
            ' Element 0 is unused, so valid rows run from 1 to NumRows, matching Data's 1-based
            ' indexing.
            Dim XYData(NumRows) As ChartStructures.PlotArrayType
            For nr = 1 To NumRows

                With XYData(nr)
                    .Group = 1
                    .X = Data(nr)
                End With
            Next
            ' FileNameCount is ByRef and MetafileName grows by one slot with earlier names kept,
            ' so repeated calls build up the caller's list of generated metafiles.
            FileNameCount = FileNameCount + 1
            ReDim Preserve MetafileName(FileNameCount)
            MetafileName(FileNameCount) = FileHelpers.MakeMetaFileName(StringTable2.GetText(146738), StringTable2.GetText(531842))
            SPL.MetaFileName = MetafileName(FileNameCount)
            SPL.EditInteractive = EditInteractive
            SPL.Formtype = BRAVATRO.Enums._FormType.HistogramFrm
            SPL.PlotSubType = PlotSubType
            SPL.XGridValues = XGridValues
            ' The dialog opens only when interactive editing is requested and the run is not in
            ' batch mode. Otherwise the chart is drawn straight from SPL with no user step.
            If ((SPL.EditInteractive <> 0) And ReportSettings.BatchMode = False) Then
                AppContext.ChartFormFactory.HistogramForm().HistInitType = 1
                Dim f As BRAVATRO.HistogramFrm = AppContext.ChartFormFactory.HistogramForm()
                ' The form gets its SPL and XYData through Clone. Of the form's state, only
                ' InString is read back below.
                f.Frm.SPL = CType(SPL.Clone(), ChartStructures.SpInParmsType)
                f.Frm.SPL.GraphicsInitType = 2
                f.Frm.InString = InString
                f.Frm.XYData = CType(XYData.Clone(), ChartStructures.PlotArrayType())
                AppContext.ChartFormFactory.HistogramForm().ShowDialog()
                ' The edited InString is taken back only when the form does not report
                ' UpdateWorkingPlot.
                If Not AppContext.ChartFormFactory.HistogramForm().UpdateWorkingPlot Then
                    InString = f.Frm.InString
                End If
                AppContext.ChartFormFactory.HistogramForm().Dispose()
            End If
            ' This runs whether or not the dialog was shown, using this method's own SPL and
            ' XYData.
            HullPlotting.DrawHistogram(SPL, XYData, InString)
        End If
    End Sub

    ''' <summary>
    ''' Maps an interval setting code to a caption. Codes outside 1 to 8 give an empty string.
    ''' </summary>
    Public Function GetSubtypeCaption(ByVal NoIntervalSetting As Integer, ByVal ClassWidth As Double) As String
        Dim s As String = ""
        Select Case NoIntervalSetting
            Case 6
                ' ClassWidth is doubled and converted with CInt, which rounds half to even. For
                ' example, 0.3 gives "Width=1 Break=.5" and 1.25 gives "Width=2 Break=.5".
                s = "Width=" & CInt(ClassWidth * 2).ToString & " Break=.5"
            Case 1
                s = "Sturge"
            Case 2
                s = "IQR"
            Case 4
                s = "SquareRoot"
            Case 5
                ' The width is printed unrounded with the current culture's formatting, for
                ' example 2.5 gives "Width=2.5".
                s = "Width=" & ClassWidth.ToString & ""
            Case 7
                s = "RootLogN"
            Case 3
                s = "Freedman"
            Case 8
                s = "Interact"
        End Select
        Return s
    End Function

    Public Sub ShowProbabilityPlot(ByRef hwn As PlotData.VariableInfo, ByRef f As PlotData.VariableInfo, ByVal VariableLabels As Integer, ByRef FileNameCount As Integer, ByRef MetafileName() As String, ByRef nr As Integer, ByRef Data() As Double, ByRef YLabel As String, ByRef e_rtb As Object, Optional ByVal NoIntervalSetting As Integer = 1, Optional ByRef ClassWidth As Double = 0)
        Dim ii As Integer
        Dim XYData() As ChartStructures.PlotArrayType
        Dim SPL As New ChartStructures.SpInParmsType
        SPL.Formtype = BRAVATRO.Enums._FormType.ProbPlotFrm
        SPL.NumRows = nr
        SPL.NumGroups = 1
        ReDim SPL.GroupName(1)
        SPL.GroupName(1) = "Probability Plot"
        ' The interactive flag comes from the first setting of f, while the display switches below
        ' come from hwn.
        SPL.EditInteractive = CType(f.Settings(0), Integer)
        SPL.ShowRadiusPct = hwn.ShowRadiusPct
        SPL.ShowNoInt = hwn.ShowNoInt
        SPL.ShowAlpha = hwn.ShowAlpha

        SPL.VariableLabels = VariableLabels
        SPL.Labels.X = "Observed"
        SPL.Labels.Y = YLabel
        SPL.Labels.Z = ""
        SPL.Labels.G = "Group"
        SPL.Labels.T = "Probability Plot"
        SPL.Labels.T1 = ""
        SPL.Labels.T2 = ""
        ' The subtitle slot D carries the interval caption, so it follows NoIntervalSetting and
        ' ClassWidth.
        SPL.Labels.D = GetSubtypeCaption(NoIntervalSetting, ClassWidth)
        ReDim XYData(nr)

        For ii = 1 To nr
            ' Progress is reported every 1000th row, for example at rows 1000 and 2000, to keep
            ' the UI responsive on large inputs.
            If (ii Mod 1000 = 0) Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(e_rtb.richtext, "Reading Data Row " & CStr(ii))
            End If
            XYData(ii).Text = "*"
            ' X and Y both hold the observed value. The probability transform is left to
            ' ExchangeParameters.
            XYData(ii).X = Data(ii)
            XYData(ii).Y = Data(ii)
            XYData(ii).Group = 1

        Next
        AppHelpers.Tick()

        ' ExchangeParameters receives FileNameCount and MetafileName ByRef, so metafile
        ' bookkeeping happens there rather than here. It is called even when nr is 0.
        ProbPlotConverter.ExchangeParameters(SPL, XYData, FileNameCount, MetafileName, hwn.Settings(0), hwn.ItemIndex, e_rtb)

    End Sub

    Public Function RenderClusterPlot(ByRef ClusterPL As ResultTypes.ClusterType, ByRef Plot As ChartStructures.ScatterPlotType, ByRef ScatPlotIn As PlotData.ScatPlotInType, ByRef PH() As PlotData.VariableInfo, ByRef Data() As Double, ByRef Matrix(,) As Integer, ByRef GrpCnt() As Integer, ByRef InvGrpCnt() As Integer, ByRef GroupName() As String) As String
        Dim k, j As Integer
        Dim TopFont As New ChartStructures.FontType
        Dim GPL(1) As ChartStructures.ScatterPlotType
        Dim spb As ChartStructures.SPSubsType
        Dim ptfs As Integer
        Dim fn As String
        Dim X0i As Integer
        Dim Y0i As Integer
        Dim X As Double
        Dim FoundY As String
        Dim y1 As Integer
        Dim LT() As ChartStructures.LineType
        Dim D(,) As Object
        Dim i1 As Integer
        Dim k1 As Integer
        Dim OldX As Double
        Dim Cnt As Integer
        Dim Near As Integer
        Dim SymArr() As ChartStructures.SymType
        Dim SubSetFactor As Double
        Dim XV(ClusterPL.NumRows) As Object
        Dim YV(ClusterPL.NumRows) As Object
        Dim YI(ClusterPL.NumRows) As Object
        Dim XI(ClusterPL.NumRows) As Object
        Dim NextX, NextY As Double
        ReDim D(ClusterPL.NumRows - 1, ClusterPL.NumRows + 1)
        Dim TmpData(ClusterPL.NumRows) As Object
        Dim NodeHeight(ClusterPL.NumRows) As Object
        Dim X2, XF, tmp1 As Double
        Dim ir, j1, grp As Integer
        Dim ic As Object
        Dim Pos, X1i, Y1i As Integer
        Dim dd, ff, xv1, xi1, yv1 As Double
        Dim FontColor, MetaHandle, OutputHandle As Integer
        Dim LabelFontName As String
        Dim CNotes As String

        ' XF is the stretch applied to vertical positions and SubSetFactor the number of rows on
        ' screen. If the whole range is shown, XF is 1. Otherwise, with XStart 11, XStop 30 and
        ' RowsPerPlot 10, XF is 20/10 = 2 and SubSetFactor is 10.
        If ClusterPL.XStart = 1 And ClusterPL.XStop = ClusterPL.NumRows Then
            XF = 1
            SubSetFactor = ClusterPL.XStop - ClusterPL.XStart + 1
        Else
            XF = (ClusterPL.XStop - ClusterPL.XStart + 1) / ClusterPL.RowsPerPlot
            SubSetFactor = ClusterPL.RowsPerPlot
        End If
        ' The row count becomes a small upward offset for leaf labels. Fewer rows give a smaller
        ' offset, for example 10 rows give 0.15.
        Select Case SubSetFactor
            Case 1 To 3
                SubSetFactor = 0.05
            Case 4 To 5
                SubSetFactor = 0.1
            Case 6 To 10
                SubSetFactor = 0.15
            Case 11 To 17
                SubSetFactor = 0.2
            Case 18 To 30
                SubSetFactor = 0.4
            Case Else
                SubSetFactor = 0.5
        End Select
        RenderClusterPlot = ""
        ' D is an Object copy of the merge matrix, so positions can later be replaced by
        ' fractional midpoints.
        For ir = 1 To ClusterPL.NumRows - 1
            For ic = 1 To ClusterPL.NumRows
                D(ir, ic) = Matrix(ir, ic)
            Next
        Next
        ' The last matrix row holds the final leaf order. XV maps each leaf id to its position,
        ' and TmpData maps each position back to its leaf id for labelling.
        For ic = 1 To ClusterPL.NumRows
            NodeHeight(ic) = 0
            XV(D(ClusterPL.NumRows - 1, ic)) = ic
            TmpData(ic) = D(ClusterPL.NumRows - 1, ic)
        Next
        For ir = 1 To ClusterPL.NumRows - 1
            For ic = 1 To GrpCnt(ir)
                ' Each row's first GrpCnt entries are turned from leaf ids into positions, using
                ' the XV mapping just built.
                D(ir, ic) = XV(D(ir, ic))
            Next
        Next
        ' Each step ir merges the two entries at the front of row ir. dd and ff are their
        ' positions, and NodeHeight gives the heights of the nodes being joined.
        For ir = 1 To ClusterPL.NumRows - 1
            dd = CDbl(D(ir, 1))
            ff = CDbl(D(ir, 2))
            ' Fractional positions are rounded half up to index NodeHeight: 2.4 becomes 2 and 2.5
            ' becomes 3.
            tmp1 = dd - Int(dd)
            If (tmp1 < 0.5) Then
                i1 = Int(dd)
            Else
                i1 = Int(dd) + 1
            End If

            tmp1 = ff - Int(ff)
            If (tmp1 < 0.5) Then
                k1 = Int(ff)
            Else
                k1 = Int(ff) + 1
            End If

            NextX = CDbl(NodeHeight(i1))
            NextY = CDbl(NodeHeight(k1))
            ' XV is reused from here on: it now holds merge positions per step, no longer the
            ' leaf-to-position map.
            XV(ir) = dd
            YV(ir) = ff
            XI(ir) = NodeHeight(i1)
            YI(ir) = NodeHeight(k1)
            X2 = (dd + ff) / 2

            tmp1 = X2 - Int(X2)
            If (tmp1 < 0.5) Then
                j = Int(X2)
            Else
                j = Int(X2) + 1
            End If

            ' The merged node's height is stored at its rounded midpoint. Merging positions 2 and
            ' 3 gives 2.5, stored at index 3, and a later lookup of 2.5 rounds back to 3.
            NodeHeight(j) = Data(ir)
            ' In every row, the first entry equal to dd within the first GrpCnt-1 slots is
            ' replaced by the midpoint, and the rest shift left. Later steps then see the merged
            ' cluster as one entry.
            For ic = 1 To ClusterPL.NumRows - 1
                OldX = dd
                Cnt = 0
                Do
                    Cnt = Cnt + 1
                    If D(ic, Cnt) = OldX Then
                        D(ic, Cnt) = (dd + ff) / 2
                        For j1 = Cnt + 1 To GrpCnt(ic) - 1
                            D(ic, j1) = D(ic, j1 + 1)
                        Next

                        Exit Do

                    End If
                Loop While Cnt < GrpCnt(ic) - 1

            Next

        Next
        GPL(1) = Plot

        Dim jj As Integer
        Dim MaxX As Double

        GPL(1).PlotData.DataLabelVar = 0

        Dim CTitle As String = ""
        Dim CSubTitle As String = ""
        Dim Min As Double

        MaxX = 0

        Min = Data(1)
        ' MaxX is the largest merge height, starting from 0. It sets the length of the root stub
        ' drawn after the main loop.
        For jj = 1 To ClusterPL.NumRows - 1
            If (MaxX < Data(jj)) Then MaxX = Data(jj)
            If (Data(jj) > 0) Then
                If (Min > Data(jj)) Then Min = Data(jj)
            End If
        Next
        ' These writes change shared ReportSettings, so they affect any plot drawn afterwards as
        ' well as this one.
        ReportSettings.PlotFontDefaults.Size = 10
        ReportSettings.PlotBounds.Bottom = 10000
        ReportSettings.PlotBounds.RightEdge = 12000
        Dim GraphParameters As New PlotData.AnalysisRow
        GraphParameters.SubTitle = CSubTitle
        GraphParameters.Title = CTitle
        GraphParameters.Footnote = CNotes

        Call ListParser.ParsePlotSettings(1, GPL, ScatPlotIn, PH, GraphParameters)
        Call ListParser.ParsePlotSettings(1, GPL, ScatPlotIn, PH, GraphParameters)

        ' The vertical axis spans the visible leaf positions with one unit of margin at each end.
        Dim sx As Double = ClusterPL.XStart - 1
        Dim ex As Double = ClusterPL.XStop + 1

        GPL(1).ConnLine.Active = -1
        GPL(1).Meta.ShowLegend = 1
        GPL(1).Meta.LegendLength = ClusterPL.Rightspace

        If GPL(1).PlotData.NumGroups = 0 Then GPL(1).PlotData.NumGroups = 1

        ReDim SymArr(GPL(1).PlotData.NumGroups)
        For grp = 1 To GPL(1).PlotData.NumGroups Step 1
            j1 = grp

            Do While j1 > 15
                j1 = j1 - 15
            Loop


            Call ChartAxisHelpers.SetAxisVisibility(GPL(1))
        Next

        Call ChartAxisHelpers.ComputeLegendWidth(GPL(1), SymArr)

        ' Heights are drawn negated, so the dendrogram grows leftward from zero. XMax is capped at
        ' 0 to keep the right edge at height zero.
        If GPL(1).PlotData.XMax > 0 Then
            GPL(1).PlotData.XMax = 0
        End If
        GPL(1).PlotData.YMin = sx
        GPL(1).PlotData.YMax = ex

        AppHelpers.Tick()

        ChartAxisHelpers.BeginPlot(MetaHandle, GPL(1), SymArr, TopFont, ptfs, LabelFontName)

        ChartAxisHelpers.ApplySubsettings(GPL(1), spb)
        ChartAxisHelpers.DrawAxes(MetaHandle, GPL(1))
        ChartAxisHelpers.DrawAxisLabels(MetaHandle, GPL(1))
        ChartAxisHelpers.DrawLegend(GPL(1), SymArr, ptfs)
        ' Xfactor and Yfactor are pixels per data unit, taken from the axis pixel locations set by
        ' BeginPlot and DrawAxes. This is why they are computed only after those calls.
        GPL(1).Xfactor = (1 / (GPL(1).PlotData.XMax - GPL(1).PlotData.XMin)) * (GPL(1).Meta.AxisLoc(1) - GPL(1).Meta.AxisLoc(0))
        GPL(1).Yfactor = (1 / (GPL(1).PlotData.YMax - GPL(1).PlotData.YMin)) * (GPL(1).Meta.AxisLoc(2) - GPL(1).Meta.AxisLoc(3))
        GPL(1).Labs.DataPoint.Font.Angle = 0
        GPL(1).Labs.DataPoint.Font.FontName = ReportSettings.PlotFontDefaults.FontName
        ChartAxisHelpers.GetFontColor(GPL(1).Labs.DataPoint.Font, FontColor)

        y1 = 0 - 1
        ReportSettings.PrintedRowCnt = 0
        ReDim LT(1)
        Call AxisGeometry.InitLineTypes(GPL(1).ConnLine, LT, GPL(1).PlotData.NumGroups, GPL(1), SymArr)
        AppHelpers.Tick()
        ReportSettings.PrintedRowCnt = 0
        ' For each merge, the two children sit at vertical positions dd and ff and at horizontal
        ' positions given by their heights. The merge sits at horizontal position -Data(k).
        For k = 1 To ClusterPL.NumRows - 1
            dd = CDbl(XV(k))
            ff = CDbl(YV(k))
            Near = 0
            ' A merge is skipped when ff lies below the window or dd lies above it.
            If ff < ClusterPL.XStart Then Near = 1
            If dd > ClusterPL.XStop Then Near = 1
            If Near = 0 Then
                ' Positions are shifted by YMin and stretched by XF, so with XF 2 each visible row
                ' takes twice the vertical space.
                Y0i = (XF * (dd - GPL(1).PlotData.YMin)) * GPL(1).Yfactor + GPL(1).Meta.AxisLoc(3)
                Y1i = (XF * (ff - GPL(1).PlotData.YMin)) * GPL(1).Yfactor + GPL(1).Meta.AxisLoc(3)
                xv1 = -Data(k)
                xi1 = -XI(k)
                yv1 = -YI(k)
                Pos = ((xv1 - GPL(1).PlotData.XMin) * GPL(1).Xfactor) + GPL(1).Meta.AxisLoc(0)
                X0i = ((xi1 - GPL(1).PlotData.XMin) * GPL(1).Xfactor) + GPL(1).Meta.AxisLoc(0)
                X1i = (yv1 - GPL(1).PlotData.XMin) * GPL(1).Xfactor + GPL(1).Meta.AxisLoc(0)
                ' LT(1) holds the horizontal segment from each child's height to the merge height,
                ' drawn only for children inside the window.
                If (dd >= ClusterPL.XStart) Then
                    LT(1).X0 = X0i
                    LT(1).Y0 = Y0i
                    LT(1).X1 = Pos
                    LT(1).Y1 = Y0i
                End If
                If ff <= ClusterPL.XStop Then
                    LT(1).X0 = Pos
                    LT(1).Y0 = Y1i
                    LT(1).X1 = X1i
                    LT(1).Y1 = Y1i
                End If
                ' When a child is outside the window, the vertical connector's end is clamped to
                ' the bottom (AxisLoc(3)) or top (AxisLoc(2)) axis edge.
                If (dd < ClusterPL.XStart) Then
                    If (ff <= ClusterPL.XStop) Then
                        'draw a vertical line from XI(k) to XV(k)
                        Y0i = GPL(1).Meta.AxisLoc(3)
                    Else
                        'draw a line from XV(k) to YV(k)
                        Y0i = GPL(1).Meta.AxisLoc(3)
                        Y1i = GPL(1).Meta.AxisLoc(2)

                    End If
                Else
                    If ff <= ClusterPL.XStop Then
                    Else
                        Y1i = GPL(1).Meta.AxisLoc(2)
                    End If
                End If
                LT(1).X0 = Pos
                LT(1).Y0 = Y0i
                LT(1).X1 = Pos
                LT(1).Y1 = Y1i
            End If

        Next

        ' dd and ff still hold the last merge, so X is the root's midpoint. Its stub runs from
        ' -MaxX to the left axis edge when inside the window.
        X = (dd + ff) / 2
        If ((X >= ClusterPL.XStart) And (X <= ClusterPL.XStop)) Then
            Y0i = (XF * (X - GPL(1).PlotData.YMin)) * GPL(1).Yfactor + GPL(1).Meta.AxisLoc(3)
            X0i = GPL(1).Meta.AxisLoc(0)
            Pos = ((-MaxX - GPL(1).PlotData.XMin) * GPL(1).Xfactor) + GPL(1).Meta.AxisLoc(0)

            LT(1).X0 = Pos
            LT(1).Y0 = Y0i
            LT(1).X1 = X0i
            LT(1).Y1 = Y0i

        End If

        Call AppHelpers.Tick()
        For k = ClusterPL.XStart To ClusterPL.XStop
            ' TmpData gives the leaf at position k, and InvGrpCnt maps it to a GroupName index for
            ' the label text.
            FoundY = GroupName(InvGrpCnt(TmpData(k)))

            Pos = (XF * (k + SubSetFactor - GPL(1).PlotData.YMin)) * GPL(1).Yfactor + GPL(1).Meta.AxisLoc(3)
            ' Labels are placed 100 units right of the right axis, raised by SubSetFactor so they
            ' sit between rows.
            AxisRangeCalculator.DrawText(MetaHandle, FoundY, GPL(1).Meta.AxisLoc(1) + 100, Pos, GPL(1).Labs.DataPoint.Color, FontColor, 0, 0)

        Next
        ' LabelName is placed one row beyond XStop, like a heading above the leaf labels.
        Pos = (XF * (ClusterPL.XStop + 1 + SubSetFactor - GPL(1).PlotData.YMin)) * GPL(1).Yfactor + GPL(1).Meta.AxisLoc(3)
        AxisRangeCalculator.DrawText(MetaHandle, ClusterPL.LabelName, GPL(1).Meta.AxisLoc(1) + 100, Pos, GPL(1).Labs.DataPoint.Color, FontColor, 0, 0)


        Call ChartAxisHelpers.DrawFrame(2, MetaHandle, OutputHandle, GPL(1).Meta.RightEdge, GPL(1).Meta.Bottom, LabelFontName)
        fn = FileHelpers.MakeMetaFileName(StringTable2.GetText(533565), StringTable2.GetText(533572))
        Call ChartAxisHelpers.SaveMetafile(OutputHandle, fn, ScatPlotIn.PictureSizeFlag)
        Call ChartAxisHelpers.EndPlot(OutputHandle)

        ' The caller receives the metafile name. The empty string set earlier is the result only
        ' if the function exits before this point.
        RenderClusterPlot = fn
    End Function

End Module
End Namespace

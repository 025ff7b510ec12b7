' Prepares and draws the box plot for one plot request. ProcessBoxPlotInput registers a new
' metafile name, optionally lets the user edit the settings string in BoxPlotFrm, then loads the
' settings and hands off to DrawBoxPlot. PrepareBoxPlotData and PrepareUserErrorBars turn each
' point's Y into the value axis's scale. They build sort indices and per-point group and label
' arrays, size one summary record per group, and pass everything to the statistics routines.
' ComputeDensities fills density traces scaled so each group peaks at 1, and the two draw routines
' place labels and extra symbols, swapping coordinates when the plot is rotated.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports BRAVATRO
Imports BRAVATRO.Enums
Namespace Charting
Partial Module BoxPlotModule

	''' <summary>
	''' SP is an Object, so its notes box is reached by late binding, which Option Strict Off
	''' permits.
	''' </summary>
	Public Sub ProcessBoxPlotInput(ByRef SPInParms As PlotData.VariableInfo, ByRef SPInStruc As BoxPlotInStructure, ByRef OutNumGraphs As Integer, ByRef OutMetaFiles() As String, ByRef SP As Object)
		' Procedure to make a BoxPlot

		Dim Frm As BoxPlotFrm
        Dim BoxPlotThread As BackgroundWorker
        Dim BPD As BoxPlotStructure

        ' This call is late-bound: the note goes to the panel's notes box, as every other note.
        RichTextHelper.AppendNote(SP.RichTextBox_Notes, SPInStruc.SPL.OutMsg)

		' With no rows, nothing is counted or drawn and the graph count and metafile list are left
		' unchanged.
		If SPInStruc.SPL.NumRows > 0 Then
			' Metafile slots are 1-based: a count of 2 becomes 3, the array is resized to 0..3
			' keeping earlier names, and slot 3 gets the new name.
			OutNumGraphs = OutNumGraphs + 1
			ReDim Preserve OutMetaFiles(OutNumGraphs)
			OutMetaFiles(OutNumGraphs) = FileHelpers.MakeMetaFileName(StringTable2.GetText(532036), "Temp")
			SPInStruc.SPL.MetaFileName = OutMetaFiles(OutNumGraphs)

			If CBool(SPInStruc.SPL.EditInteractive) And Not ReportSettings.UnattendedMode Then
				' Frm and BoxPlotFrm are the same default form instance, so the settings written
				' through either name reach the dialog.
				Frm = BoxPlotFrm
                BoxPlotFrm.ProcDataInputType = SPInStruc.SPL.ProcDataInputType
                BoxPlotFrm.FormType = SPInStruc.SPL.Formtype
                ' The form gets clones of the settings and data, so changes made in the dialog
                ' reach the caller only through InString.
                Frm.BPStructureIn.SPL = SPInStruc.SPL.Clone
				Frm.BPStructureIn.InString = SPInParms.InString(0)
				Frm.BPStructureIn.XYData = SPInStruc.XYData.Clone
				BoxPlotFrm.ShowDialog()

				' A cancelled dialog keeps the original settings string, which is still loaded and
				' drawn below.
				If Not BoxPlotFrm.Cancelled Then
					SPInParms.InString(0) = Frm.BPStructureIn.InString
				End If
				BoxPlotFrm.Dispose()
            End If

			BoxPlotThread = New BackgroundWorker
            ' The settings string is parsed here, after any edit, so the drawing always uses the
            ' final string.
            BPD.LoadParameters(SPInStruc.SPL.Formtype, SPInStruc.SPL.ProcDataInputType, SPInParms.InString(0))
            DrawBoxPlot(SPInStruc, BPD, BoxPlotThread)

        End If
    End Sub

    Public Sub DrawBoxPlotLabel(ByRef PD As BoxPlotStructure, ByRef WhichLabel As Single, ByRef WhichLabel2 As Single, ByRef DataLabel As String, ByRef Gr As System.Drawing.Graphics)
        'This procedure plots the text given in DataLabel at the (x,y) location, after plotting the data point.
        ' It plots only one point.
        PD.DataLabel.Text = DataLabel
        'Find the boundaries for testing inbounds
        Dim YLo As Integer = PD.Meta.AxisLoc(PD.Meta.LoVert)
        Dim YHi As Integer = PD.Meta.AxisLoc(PD.Meta.HiVert)
        Dim XLo As Integer = PD.Meta.AxisLoc(PD.Meta.LoHort)
        Dim XHi As Integer = PD.Meta.AxisLoc(PD.Meta.HiHort)
        Dim X As Single
        Dim Y As Single
        ' On a rotated plot the two incoming coordinates trade roles before the bounds test.
        If PD.Meta.Rotated Then
            X = WhichLabel2
            Y = WhichLabel
        Else
            X = WhichLabel
            Y = WhichLabel2
        End If
        ' The label is drawn only when Y lies from XHi to XLo and X lies from YLo to YHi; any
        ' point outside is skipped silently.
        If Y >= XHi And Y <= XLo AndAlso X >= YLo And X <= YHi Then
            LineRenderer.DrawScatterLabel(X, Y, PD.DataLabel, PD.DataLabelPosition, Gr)
        End If
    End Sub

    Public Sub PrepareBoxPlotData(ByRef BPD As BoxPlotStructure, ByVal XYData() As ChartStructures.PlotArrayType, ByRef SortData() As Double, ByRef SortedIndex() As Integer, ByRef Gp() As Integer, ByRef TextLabel() As String, ByRef Density As ChartStructures.DensityTraceType, ByRef Density1(,) As RangeDefinitions.DensityPoint, ByRef Box() As ChartStructures.FiveNumberSummaryType)

        ' Arrays are used from index 1 to N, and slot 0 is left unused.
        ReDim SortData(BPD.PD.N)
        ReDim SortedIndex(BPD.PD.N)
        ReDim Gp(BPD.PD.N)
        ReDim TextLabel(BPD.PD.N)

        Dim I As Integer
        For I = 1 To BPD.PD.N
            ' Values are put into the value axis's scale before sorting, so order and statistics
            ' follow what the axis shows.
            SortData(I) = AxisRangeCalculator.TransformValue(XYData(I).Y, BPD.Axis(BPD.Meta.LoNum).Scale, BPD.Axis(BPD.Meta.LoNum).LogBaseId)
        Next I

        RankUtilities.SortIndices2(BPD.PD.N, SortData, SortedIndex)
        For I = 1 To BPD.PD.N
            Gp(I) = XYData(SortedIndex(I)).Group
            TextLabel(I) = XYData(SortedIndex(I)).Text ' Get the TextLabel factor
        Next I

        BPD.Box.N = BPD.PD.N
        BPD.Box.NumGroups = BPD.PD.NumGroups
        ' Every group is treated as active, starting from group 1.
        BPD.Box.NumGroupsActive = BPD.Box.NumGroups
        BPD.Box.GroupStart = 1

        ReDim Box(BPD.Box.NumGroupsActive)

        ' Each group's summary record starts with the same percentile flag and the fence
        ' multipliers, type and percents taken from the shared box settings.
        For I = BPD.Box.GroupStart To BPD.Box.NumGroupsActive
            Box(I).Percentile = 1
            Box(I).InnerFence = BPD.Box.MultInnerFence
            Box(I).OuterFence = BPD.Box.MultOuterFence
            Box(I).FenceType = BPD.Box.FenceType
            Box(I).InnerFencePcnt = BPD.Box.PcntInnerFence
            Box(I).OuterFencePcnt = BPD.Box.PcntOuterFence
        Next I

        ComputeBoxPlotStatistics(BPD.Box, SortData, SortedIndex, Gp, Box, BPD.PTile, BPD.ErrBar)
    End Sub

    Public Sub PrepareUserErrorBars(ByVal UserErrInType As _UserErrorInputType, ByRef BPD As BoxPlotStructure, ByVal XYData() As ChartStructures.PlotArrayType, ByRef SortData() As Double, ByRef SortUpperErr() As Double, ByRef SortLowerErr() As Double, ByRef SortedIndex() As Integer, ByRef Gp() As Integer, ByRef TextLabels() As String, ByRef Box() As ChartStructures.FiveNumberSummaryType)

        ReDim SortData(BPD.PD.N)
        ReDim SortUpperErr(BPD.PD.N)
        ReDim SortLowerErr(BPD.PD.N)
        ReDim SortedIndex(BPD.PD.N)
        ReDim Gp(BPD.PD.N)
        ReDim TextLabels(BPD.PD.N)

        Dim I As Integer
        ' Point values are transformed exactly as in PrepareBoxPlotData, so both paths rank points
        ' alike.
        For I = 1 To BPD.PD.N
            SortData(I) = AxisRangeCalculator.TransformValue(XYData(I).Y, BPD.Axis(BPD.Meta.LoNum).Scale, BPD.Axis(BPD.Meta.LoNum).LogBaseId)
        Next I
        Select Case UserErrInType
            ' With no user errors the error arrays stay at the zeros ReDim gives them.
            Case _UserErrorInputType.None
            Case _UserErrorInputType.Delta
                For I = 1 To BPD.PD.N
                    ' The delta is added before the scale transform: Y of 5 with a delta of 2
                    ' gives an upper bound from 7 and a lower bound from 3, each then transformed.
                    SortUpperErr(I) = AxisRangeCalculator.TransformValue(XYData(I).Y + XYData(I).ErrY.UserDelta, BPD.Axis(BPD.Meta.LoNum).Scale, BPD.Axis(BPD.Meta.LoNum).LogBaseId)
                    SortLowerErr(I) = AxisRangeCalculator.TransformValue(XYData(I).Y - XYData(I).ErrY.UserDelta, BPD.Axis(BPD.Meta.LoNum).Scale, BPD.Axis(BPD.Meta.LoNum).LogBaseId)
                Next I
            Case _UserErrorInputType.Bounds
                For I = 1 To BPD.PD.N
                    SortUpperErr(I) = AxisRangeCalculator.TransformValue(XYData(I).ErrY.UserUpperBound, BPD.Axis(BPD.Meta.LoNum).Scale, BPD.Axis(BPD.Meta.LoNum).LogBaseId)
                    SortLowerErr(I) = AxisRangeCalculator.TransformValue(XYData(I).ErrY.UserLowerBound, BPD.Axis(BPD.Meta.LoNum).Scale, BPD.Axis(BPD.Meta.LoNum).LogBaseId)
                Next I
        End Select

        ' The error arrays stay in original point order; only SortedIndex, Gp and TextLabels
        ' follow the sort.
        RankUtilities.SortIndices2(BPD.PD.N, SortData, SortedIndex)
        For I = 1 To BPD.PD.N
            Gp(I) = XYData(SortedIndex(I)).Group
            TextLabels(I) = XYData(SortedIndex(I)).Text
        Next I

        BPD.Box.N = BPD.PD.N
        BPD.Box.NumGroups = BPD.PD.NumGroups
        BPD.Box.NumGroupsActive = BPD.Box.NumGroups
        BPD.Box.GroupStart = 1

        ' Unlike PrepareBoxPlotData, no fence settings are copied into the group records before
        ' they are summarized.
        ReDim Box(BPD.Box.NumGroupsActive)

        ApplySummaryStatistics(BPD.Box, SortData, SortUpperErr, SortLowerErr, SortedIndex, Gp, BPD.ErrBar, Box)

    End Sub

    Public Sub ComputeDensities(ByRef BPD As BoxPlotStructure, ByVal XYData() As ChartStructures.PlotArrayType, ByRef SortData() As Double, ByRef SortedIndex() As Integer, ByRef Gp() As Integer, ByRef Density As ChartStructures.DensityTraceType, ByRef Density1(,) As RangeDefinitions.DensityPoint, ByRef Box() As ChartStructures.FiveNumberSummaryType)


        ' 1/13/97  Added logic to test for density% = 0

        If BPD.Density.IntWidthMethod = 0 Then
            Density.DensityPercent = 0
        Else
            Density.DensityPercent = BPD.Density.IntWidthPctRange
        End If

        Density.NumDensities = BPD.Density.NumCalcPoints
        Density.XMax = BPD.Axis(BPD.Meta.LoNum).Ref.Maximum
        Density.XMin = BPD.Axis(BPD.Meta.LoNum).Ref.Minimum
        ' The width is a tenth of the value axis range: an axis from 0 to 50 gives 5.
        Density.Wide = (Density.XMax - Density.XMin) / 10 'just some value

        ' The array is reset to a single cell first, so callers get a valid array even when
        ' density display is off.
        ReDim Density1(0, 0) ' like zero it to avoid problems
        If BPD.Density.ShowDensity Then
            DensityCalculator.ComputeDensities(BPD.PD.N, BPD.PD.NumGroups, SortData, SortedIndex, Gp, Density1, Density)
            ' scale the density values of each group so that its maximum is 1
            Dim I As Integer
            Dim J As Integer
            Dim MaxValue As Double
            For I = 1 To BPD.PD.NumGroups
                MaxValue = 0
                For J = 1 To Density.NumDensities
                    If Density1(I, J).U > MaxValue Then MaxValue = Density1(I, J).U
                Next J
                ' A group whose values never rise above 0 is left as is, avoiding a division by
                ' zero; otherwise values 0.2, 0.5 and 0.4 become 0.4, 1 and 0.8.
                If MaxValue > 0 Then
                    For J = 1 To Density.NumDensities
                        Density1(I, J).U = Density1(I, J).U / MaxValue
                    Next J
                End If
            Next I
        End If
    End Sub


    Public Sub DrawExtraSymbols(ByVal BPD As BoxPlotStructure, ByRef Gr As System.Drawing.Graphics)
        Dim I As Integer
        Dim horz As Integer
        Dim vert As Integer
        Dim X As Single
        Dim Y As Single
        Dim XTemp As Double
        Dim YTemp As Double
        For I = 1 To BPD.ExtraSymbols.NumRefs
            With BPD.ExtraSymbols.Ref(I)
                If .Active Then
                    ' Validity is recomputed on each draw: a symbol counts as valid only when both
                    ' its X and Y locations are numeric.
                    .Valid = 0
                    If IsNumeric(.LocationX) Then
                        If IsNumeric(.LocationY) Then
                            .Valid = 1
                        End If
                    End If
                    If .Valid Then
                        ' Axes 0 and 2 trade roles when rotated, and the swapped DrawSymbol call
                        ' below passes axis 2's pixel as its first coordinate in either case.
                        If BPD.Meta.Rotated Then
                            horz = 0
                            vert = 2
                        Else
                            horz = 2
                            vert = 0
                        End If
                        With BPD.Axis(horz)
                            XTemp = AxisRangeCalculator.TransformValue(CDbl(BPD.ExtraSymbols.Ref(I).LocationX), .Scale, .LogBaseId)
                            X = CSng(AxisGeometry.ToPixel(XTemp, XTemp, .Intercept, .Slope))
                        End With
                        With BPD.Axis(vert)
                            YTemp = AxisRangeCalculator.TransformValue(CDbl(BPD.ExtraSymbols.Ref(I).LocationY), .Scale, .LogBaseId)
                            Y = CSng(AxisGeometry.ToPixel(YTemp, YTemp, .Intercept, .Slope))
                        End With

                        If BPD.Meta.Rotated Then
                            LineRenderer.DrawSymbol(BPD.ExtraSymbols.Group(I), Y, X, Gr)
                        Else
                            LineRenderer.DrawSymbol(BPD.ExtraSymbols.Group(I), X, Y, Gr)
                        End If
                    End If
                End If
            End With
        Next I
    End Sub
End Module
End Namespace

Option Strict Off
Option Explicit On
Namespace Charting
Friend NotInheritable Class SurfacePlotLauncher
	Dim reportWriter As PlotData.HeType
	Dim rulers() As PlotData.RulerType
	Dim sectionList() As PlotData.SectionListType
	Dim ppcrNum As Integer
	Dim sinRunningTotal As Integer
	Dim outputLines() As String
	Dim messages() As String
	Dim sectionCount As Integer
	Dim zeroCount As Integer
	Dim itemCount As Integer
	Dim tableIndex As Integer
	Dim graphNumber As Integer
	Dim labelText1 As String
	Dim labelText2 As String
	Dim labelText3 As String
	Dim plotArray() As ChartStructures.PlotArrayType
	Dim validRowsCount As Integer
    Dim obsIndex As Integer
	Dim xValue As ValueModule.ValueType
	Dim yValue As ValueModule.ValueType
	Dim zValue As ValueModule.ValueType
	Dim xObject As Object
	Dim yObject As Object
	Dim zObject As Object
	Dim contourSubType As BRAVATRO.Enums._ContourSubType
	Dim labelSubstitutes As ChartStructures.LabelSubstitutesType
	Dim rowIndex As Integer
	Dim columnIndex As Integer

	''' <summary>
	''' A note is always appended. When numRows is zero or less, nothing else happens, so plotCount,
	''' metaFileNames and inString keep their values.
	''' </summary>
	Public Sub ShowSurfacePlot(ByRef subType As Integer, ByRef numRows As Integer, ByRef xyzData() As ChartStructures.PlotArrayType, ByRef labelSubs As ChartStructures.LabelSubstitutesType, ByRef plotCount As Integer, ByRef metaFileNames() As String, ByRef editInteractive As Integer, ByRef inString As String, ByRef panelForm As BRAVATRO.PanelFrm)
		Dim surfaceSettings As ChartStructures.SpInParmsType

		With panelForm
			RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(533110))
		End With
		If numRows > 0 Then
			surfaceSettings.Labels = CType(labelSubs.Clone, ChartStructures.LabelSubstitutesType)
			surfaceSettings.NumRows = numRows
			ReDim surfaceSettings.GroupName(surfaceSettings.NumGroups)
			' plotCount is raised before the resize, so the new name goes in at index plotCount,
			' the new upper bound. Preserve keeps the earlier names.
			plotCount = plotCount + 1
			ReDim Preserve metaFileNames(plotCount)
			metaFileNames(plotCount) = FileHelpers.MakeMetaFileName(StringTable2.GetText(1200650), StringTable2.GetText(531476))
			surfaceSettings.MetaFileName = metaFileNames(plotCount)
			surfaceSettings.EditInteractive = editInteractive

            surfaceSettings.Formtype = BRAVATRO.Enums._FormType.SurfacePlot3DFrm

			' The dialog opens only when interactive editing is requested and the report is not in
			' batch mode. Otherwise the settings go to rendering as passed.
			If ((surfaceSettings.EditInteractive <> 0)) And ReportSettings.BatchMode = False Then
                AppContext.ChartFormFactory.SurfacePlot3DForm().PlotSettings.PlotSubType = CType(subType, BRAVATRO.Enums._PlotSubType)
                With AppContext.ChartFormFactory.SurfacePlot3DForm()
                    .Frm.SPL = CType(surfaceSettings.Clone, ChartStructures.SpInParmsType)
                    .Frm.SPL.GraphicsInitType = 2
                    .Frm.InString = inString
                    ' Array Clone gives the dialog its own array object rather than the caller's
                    ' xyzData array.
                    .Frm.XYData = CType(xyzData.Clone, ChartStructures.PlotArrayType())
                    AppContext.ChartFormFactory.SurfacePlot3DForm().ShowDialog()
                    ' On cancel, the caller's inString stays unchanged.
                    If AppContext.ChartFormFactory.SurfacePlot3DForm().Cancelled = False Then
                        inString = .Frm.InString
                    End If
                    AppContext.ChartFormFactory.SurfacePlot3DForm().Dispose()
                End With
			End If
			' This runs whether the dialog was skipped, accepted or cancelled.
			SurfacePlot3DInputs.RenderSurfacePlot(subType, surfaceSettings, xyzData, inString)
		End If
	End Sub

	''' <summary>
	''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
	''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
	''' The step that reads the X, Y, Z rows is not in the files: it leaves them in plotArray and
	''' validRowsCount, the chart's labels in labelSubstitutes and the records holding the edit flag
	''' and the chart's settings in rowIndex and columnIndex; the surface is drawn from them.
	''' </summary>
	Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
		ShowSurfacePlot(contourSubType, validRowsCount, plotArray, labelSubstitutes, graphNumber, outputLines, CInt(Records(rowIndex).Values(0)), Records(columnIndex).Values(0), Frm)
	End Sub
End Class
End Namespace

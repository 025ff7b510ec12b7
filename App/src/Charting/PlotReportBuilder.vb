Option Strict Off
Option Explicit On

Imports RENLEVO
Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Friend NotInheritable Class PlotReportBuilder
#Region "Variables"


	Private rulers() As PlotData.RulerType
	Private plotCount As Integer

	Private reportWriter As PlotData.HeType


	'INPUT RELATED VARIABLES
	Private sectionList() As PlotData.SectionListType

	Private errorMessage As String
	Private messages() As String
	Private dataRecords() As PlotData.VariableInfo
	Private panel As BRAVATRO.PanelFrm
	'Temp vars


	Private colSelected() As Integer 'Col selected array.  1 if true.

	Private numPlots As Integer 'Num plots for an object
	Private numDataPoints As Integer 'Num data points for a var
	Private numRowColumns As Integer 'Num row columns
	Private workIndex1 As Integer
	Private workIndex2 As Integer
	Private workIndex3 As Integer
	Private workIndex4 As Integer
	Private boxPlotIn As BoxPlotModule.BoxPlotInStructure
	Private boxPlot As BoxPlotModule.BoxPlotStructure
	'Temp plot vars


	Private plotArray As ChartStructures.PlotArrayType

	Private tempValue1 As ValueModule.ValueType
	Private tempValue2 As ValueModule.ValueType
	Private tempValue3 As ValueModule.ValueType
	Private tempValue4 As ValueModule.ValueType
	Private tempValue5 As ValueModule.ValueType
	Private tempValue6 As ValueModule.ValueType
	Private tempValue7 As ValueModule.ValueType
	Private tempValue8 As ValueModule.ValueType
	Private varInfo As ImportSettings.VarInfoType
	Private tableSettings As PlotData.AnalysisRow


	Dim labels() As String

	Dim factors1() As StatisticalTypes.FactorType
	Dim factors2() As StatisticalTypes.FactorType
	Dim factors3() As StatisticalTypes.FactorType

	Dim factors4() As StatisticalTypes.FactorType

	Dim tempCount1 As Integer
	Dim tempCount2 As Integer

	Dim tempObject1 As Object
	Dim tempObject2 As Object
	Dim tempObject3 As Object
	Dim tempObject4 As Object

	Dim tempDouble1 As Double
	Dim tempDouble2 As Double
	Dim tempDouble3 As Double
	Dim tempDouble4 As Double


	'New Structure based values

	Dim groupRecord As PlotData.GroupRecord
	Dim groupRecords() As PlotData.GroupRecord
	Dim labelsExtra() As String
	Dim recordIndex As Integer
	Dim sectionCount As Integer
	Dim cellText(,) As String
	Dim tableData1(,) As Object
	Dim tableData2(,) As Object
	Dim tableData3(,) As Object
	Dim breakParms1 As PlotData.BreakParmType
	Dim breakParms2 As PlotData.BreakParmType
	Dim breakParms3 As PlotData.BreakParmType
	Dim tempCount3 As Integer
	Dim state As ReportState
#End Region

#Region "Methods"
	Private Sub AddBoxPlot()
		' With no rows, nothing is counted, logged or drawn.
		If boxPlotIn.SPL.NumRows > 0 Then
			plotCount = plotCount + 1
			RichTextHelper.AppendNote(panel.RichTextBox_Notes, "Box Plot " & boxPlot.PlotTitle & " added, item = " & plotCount)
			' labelsExtra is 1-based and grows by one per plot, so index 0 is never filled.
			ReDim Preserve labelsExtra(plotCount)
			labelsExtra(plotCount) = FileHelpers.MakeMetaFileName(Replace(boxPlot.PlotTitle, " added, item = ", ""), "")
			boxPlotIn.SPL.MetaFileName = labelsExtra(plotCount)
			boxPlotIn.SPL.GraphicsInitType = 2
			' Only the first plot added can open the dialog; later plots reuse the formula kept in
			' dataRecords.
			If plotCount = 1 Then
				If boxPlotIn.SPL.EditInteractive Then
					'Display the box plot dialog.
					With AppContext.ChartFormFactory.GetBoxPlotForm()
						'Tell the dialog which database to use
						AppContext.ChartFormFactory.GetBoxPlotForm().ProcDataInputType = boxPlotIn.SPL.ProcDataInputType
						AppContext.ChartFormFactory.GetBoxPlotForm().FormType = boxPlotIn.SPL.Formtype
						'Copy the parameters to the dialog
						.BPStructureIn.SPL = CType(boxPlotIn.SPL.Clone, ChartStructures.SpInParmsType)
						.BPStructureIn.InString = dataRecords(recordIndex).Formula(0)
						.BPStructureIn.XYData = CType(boxPlotIn.XYData.Clone, ChartStructures.PlotArrayType())
						AppContext.ChartFormFactory.GetBoxPlotForm().ShowDialog
						'Transfer parameters BACK from dialog
						If Not AppContext.ChartFormFactory.GetBoxPlotForm().Cancelled Then
							dataRecords(recordIndex).Formula(0) = .BPStructureIn.InString 'Copy back the formula
						End If
						' The formula has already been read back, so disposing the form here loses
						' nothing.
						AppContext.ChartFormFactory.GetBoxPlotForm().Dispose()
					End With
				End If
			End If
			' This runs whether or not the dialog was shown, so rendering always uses the current
			' stored formula.
			boxPlotIn.InString = dataRecords(recordIndex).Formula(0)
			RenderBoxPlot()
		End If
	End Sub

#End Region

	''' <summary>
	''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
	''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
	''' TableNo is the number the case passes (25 ... 64); the steps that read it are not in the
	''' files, only the box-plot step is.
	''' </summary>
	Public Sub Run(ByVal TableNo As Integer, ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
		dataRecords = Records
		panel = Frm
		AddBoxPlot()
	End Sub
End Class
End Namespace

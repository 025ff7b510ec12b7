Namespace Charting
Partial Friend NotInheritable Class PlotReportBuilder
	''' <summary>
	''' Draws the box plot of boxPlotIn with the settings read from its formula (boxPlotIn.InString),
	''' as BoxPlotModule.ProcessBoxPlotInput draws after its dialog.
	''' </summary>
	Private Sub RenderBoxPlot()
		boxPlot.LoadParameters(boxPlotIn.SPL.Formtype, boxPlotIn.SPL.ProcDataInputType, boxPlotIn.InString)
		BoxPlotModule.DrawBoxPlot(boxPlotIn, boxPlot, New System.ComponentModel.BackgroundWorker)
	End Sub
End Class
End Namespace

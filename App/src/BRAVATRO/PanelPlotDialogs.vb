Imports Charting

' The chart dialogs that the procedure panel's saved-plot buttons reopen (PanelFrm.OnPlotButtonClick,
' PanelFrm.PlotButton.vb) and that no file holds. Each is a chart dialog as ScatterPlotFrm1 is: it holds the
' plot input to edit (Frm: the settings SPL and the input text InString) and is read back after
' ShowDialog when not Cancelled.
Namespace BRAVATRO

''' <summary>The dialog of an ECG-style series display (procedure 94).</summary>
Public Class ECGDisplay1Frm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>The dialog of the second ECG-style series display (procedure 77).</summary>
Public Class ECGDisplay2Frm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>The dialog of a 3-D scatter plot (procedure 52).</summary>
Public Class ScatterPlot3DFrm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>The dialog of a 3-D surface plot (procedure 53).</summary>
Public Class SurfacePlot3DFrm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
    ''' <summary>The surface's layout settings; its PlotSubType picks the defaults the dialog starts from.</summary>
    Friend PlotSettings As ChartStructures.ScatterPlotType
End Class

''' <summary>The dialog of a histogram (procedure 47); HistInitType is the start mode the panel sets before showing it.</summary>
Public Class HistogramFrm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
    Friend HistInitType As Integer
    ''' <summary>Set when the dialog draws the edits into the working plot itself; the caller then keeps its own settings text.</summary>
    Friend UpdateWorkingPlot As Boolean
End Class

''' <summary>The dialog of a regression plot (procedure 58).</summary>
Public Class RegressionPlotFrm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>The dialog of the second regression plot (procedure 59).</summary>
Public Class RegressionPlot2Frm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>The dialog of a fitted-curve plot (procedure 60).</summary>
Public Class CurveFitPlotFrm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>The dialog of a ROC curve (procedure 83).</summary>
Public Class RocPlotFrm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>The dialog of a Passing-Bablok comparison plot (procedure 80).</summary>
Public Class PassingBablokFrm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>The dialog of a Pareto chart (procedure 73); FormType is the variant.</summary>
Public Class ParetoFrm
    Inherits ChartFormatDialog
    Friend FormType As Enums._FormType
    Friend Frm As ChartStructures.ScatterPlotInType
End Class

''' <summary>
''' The dialog of a forest plot (procedure 84), drawn as the meta-analysis scatter chart
''' (MetaPlotBuilder): FormType is the variant, Plot the chart's settings.
''' </summary>
Public Class ForestPlotFrm
    Inherits ChartFormatDialog
    Friend FormType As Enums._FormType
    Friend Frm As ChartStructures.ScatterPlotInType
    Friend Plot As ChartStructures.ScatterPlotType
End Class

End Namespace

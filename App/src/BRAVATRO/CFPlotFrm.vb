Imports Charting

Namespace BRAVATRO
''' <summary>The dialog of a fitted-curve scatter plot: the plot's settings, points and input text to edit.</summary>
Public Class CFPlotFrm
    Inherits ChartFormatDialog
    Friend SPScatterPlotData As ChartStructures.ScatterPlotInType

    ''' <summary>True when the dialog was cancelled: the caller takes the edited input text when it is False.</summary>
    Friend ReadOnly Property OK_Button As Boolean
        Get
            Return Cancelled
        End Get
    End Property
End Class
End Namespace

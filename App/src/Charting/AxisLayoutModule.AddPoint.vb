Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' The shorter forms the control-chart procedures add points with (AddPoint, AddLimitLine,
    ''' QcCusumPlot, QCLineValsCharts): each stores through
    ''' AddDataPoint, with -1.7E+308 (missing) for the values and False for the flags not given.
    ''' </summary>
    Friend Sub AddPoint(ByVal X As Double, ByVal Y As Double, ByRef PointArray As QCPlotPointArrayType)
        AddDataPoint(X, Y, -1.7E+308, -1.7E+308, False, False, False, PointArray)
    End Sub

    ''' <summary>A band point: its lower and upper values at X, no Y.</summary>
    Friend Sub AddPoint(ByVal X As Double, ByVal Lower As Double, ByVal Upper As Double, ByRef PointArray As QCPlotPointArrayType)
        AddDataPoint(X, -1.7E+308, Lower, Upper, False, False, False, PointArray)
    End Sub

    Friend Sub AddPoint(ByVal X As Double, ByVal Y As Double, ByVal Lower As Double, ByVal Upper As Double, ByVal XYOutofControl As Boolean, ByRef PointArray As QCPlotPointArrayType, Optional ByVal RunsValue As Integer = 0, Optional ByVal RowLabel As String = "")
        AddDataPoint(X, Y, Lower, Upper, XYOutofControl, False, False, PointArray, RunsValue, RowLabel)
    End Sub

    ''' <summary>A plotted statistic with its run count, row label and data label.</summary>
    Friend Sub AddLimitLine(ByVal X As Double, ByVal Y As Double, ByVal Lower As Double, ByVal Upper As Double, ByVal XYOutofControl As Boolean, ByRef PointArray As QCPlotPointArrayType, ByVal RunsValue As Integer, ByVal RowLabel As String, ByVal DataLabel As String)
        AddDataPoint(X, Y, Lower, Upper, XYOutofControl, False, False, PointArray, RunsValue, RowLabel, DataLabel)
    End Sub

    ''' <summary>A CUSUM point: the lower and upper sums, each flagged when it is out of control.</summary>
    Friend Sub QcCusumPlot(ByVal X As Double, ByVal Lower As Double, ByVal Upper As Double, ByVal LowerOutofControl As Boolean, ByVal UpperOutofControl As Boolean, ByRef PointArray As QCPlotPointArrayType, ByVal RowLabel As String, ByVal DataLabel As String)
        AddDataPoint(X, -1.7E+308, Lower, Upper, False, LowerOutofControl, UpperOutofControl, PointArray, 0, RowLabel, DataLabel)
    End Sub

    Friend Sub QCLineValsCharts(ByVal X As Double, ByVal Lower As Double, ByVal Upper As Double, ByVal LowerOutofControl As Boolean, ByVal UpperOutofControl As Boolean, ByRef PointArray As QCPlotPointArrayType, ByVal RowLabel As String, ByVal DataLabel As String)
        QcCusumPlot(X, Lower, Upper, LowerOutofControl, UpperOutofControl, PointArray, RowLabel, DataLabel)
    End Sub

End Module
End Namespace

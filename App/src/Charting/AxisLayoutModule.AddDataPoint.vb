Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>Adds a reading (X, Y) with no limits and no flags.</summary>
    Friend Sub AddDataPoint(ByVal X As Double, ByVal Y As Double, ByRef PointArray As QCPlotPointArrayType)
        AddDataPoint(X, Y, -1.7E+308, -1.7E+308, False, False, False, PointArray)
    End Sub

    ''' <summary>Adds a pair of limits (Lower, Upper) at X with no centre value.</summary>
    Friend Sub AddDataPoint(ByVal X As Double, ByVal Lower As Double, ByVal Upper As Double, ByRef PointArray As QCPlotPointArrayType)
        AddDataPoint(X, -1.7E+308, Lower, Upper, False, False, False, PointArray)
    End Sub

    ''' <summary>Adds a point whose centre value may be out of control, with its runs count and the label shown for it.</summary>
    Friend Sub AddDataPoint(ByVal X As Double, ByVal Y As Double, ByVal Lower As Double, ByVal Upper As Double, ByVal XYOutofControl As Boolean,
                            ByRef PointArray As QCPlotPointArrayType, ByVal RunsValue As Integer, ByVal DataLabel As String)
        AddDataPoint(X, Y, Lower, Upper, XYOutofControl, False, False, PointArray, RunsValue, "", DataLabel)
    End Sub

    ''' <summary>Adds a reading (X, Y) with no limits that may be out of control, with its runs count, the label shown for it and its point label.</summary>
    Friend Sub AddDataPoint(ByVal X As Double, ByVal Y As Double, ByVal XYOutofControl As Boolean, ByRef PointArray As QCPlotPointArrayType,
                            ByVal RunsValue As Integer, ByVal DataLabel As String, ByVal DataPointLabel As String)
        AddDataPoint(X, Y, -1.7E+308, -1.7E+308, XYOutofControl, False, False, PointArray, RunsValue, "", DataLabel, DataPointLabel)
    End Sub

    ''' <summary>Adds the lower and upper cumulative sums of a CUSUM chart at X, each with its out-of-control flag, and the label shown for it.</summary>
    Friend Sub AddCusumPoint(ByVal X As Double, ByVal Lower As Double, ByVal Upper As Double, ByVal LowerOutofControl As Boolean, ByVal UpperOutofControl As Boolean,
                             ByRef PointArray As QCPlotPointArrayType, ByVal DataLabel As String)
        AddDataPoint(X, -1.7E+308, Lower, Upper, False, LowerOutofControl, UpperOutofControl, PointArray, 0, "", DataLabel)
    End Sub

End Module
End Namespace

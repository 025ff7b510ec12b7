Namespace Charting
Partial Module ChartStructures

    ''' <summary>Sums and fitted lines of one group's regression (filled by the plot routines, fitted by ChartHelpers).</summary>
    Public Structure RegressionData
        Public Who As Integer
        Public Count As Integer
        Public N1 As Double
        Public N2 As Double
        Public SX As Double
        Public SY As Double
        Public SXX As Double
        Public SYY As Double
        Public SXY As Double
        Public CorSum As Double
        Public XXCorSum As Double
        Public XYCorSum As Double
        Public CentroidX As Double
        Public CentroidY As Double
        Public IsCentroidSet As Boolean
        Public R2 As Double
        Public Slope As Double
        Public Intercept As Double
        Public InverseSlope As Double
        Public InverseIntercept As Double
        Public OrthoSlope As Double
        Public OrthoIntercept As Double
        ' The running weighted sums and the fit that ChartHelpers.UpdateFitStatistics makes of them (ModelType 0:
        ' with intercept, 1: through the origin), and the group line through the center and group points.
        Public Active As Boolean
        Public ModelType As Integer
        Public SumWeights As Double
        Public SumX As Double
        Public SumY As Double
        Public SumX2 As Double
        Public SumY2 As Double
        Public SumXY As Double
        Public SSX As Double
        Public SSY As Double
        Public SSXY As Double
        Public MeanX As Double
        Public MeanY As Double
        Public DF As Double
        Public MSE As Double
        Public RootMSE As Double
        Public RSquared As Double
        Public UseGroupLine As Boolean
        Public LineSlope As Double
        Public LineIntercept As Double
        Public LineSlope2 As Double
        Public LineIntercept2 As Double
        Public CenterX1 As Double
        Public CenterX2 As Double
        Public CenterY1 As Double
        Public CenterY2 As Double
        Public GroupX1 As Double
        Public GroupX2 As Double
        Public GroupX3 As Double
        Public GroupX4 As Double
        Public GroupY1 As Double
        Public GroupY2 As Double
        Public GroupY3 As Double
        Public GroupY4 As Double
        Public SlopeRobustM As Double
        Public InterceptRobustM As Double
        Public SlopeRobustQ As Double
        Public InterceptRobustQ As Double
        Public DemingSlope As Double
        Public DemingIntercept As Double
        ' The scatter plot's running sums beside the ones above: the frequency total (the count of
        ' points repeated by frequency), the weighted X and Y totals, and whether a value fell
        ' outside its axis.
        Public SumFreq As Double
        Public SumXW As Double
        Public SumYW As Double
        Public OutOfRangeError As Boolean
    End Structure

    ''' <summary>The points of one bin used by the geometric trend-line modes.</summary>
    Public Structure BinAxisPoints
        Public InPt As System.Drawing.PointF
        Public OutPt As System.Drawing.PointF
        Public XPt1 As System.Drawing.PointF
        Public XPt2 As System.Drawing.PointF
        Public XPt3 As System.Drawing.PointF
        Public XPt4 As System.Drawing.PointF
    End Structure

    Public Structure BinCounter
        Public N As Integer
        Public CurrentY As Integer
        Public Ax() As BinAxisPoints
    End Structure

    ''' <summary>Input range and computed ticks of one axis scale.</summary>
    Public Structure MetaRefNumbersType
        Public S As String
        Public InMin As Double
        Public InMax As Double
        Public OutMin As Double
        Public OutMax As Double
        Public Range As Double
        Public RangeRatio As Double
        Public Interval As Double
        Public Base As Double
        Public Decimals As Integer
        Public DecimalsIn As Integer
        Public MinMaxFixed As Integer
        Public TargetTicks As Integer
        Public NumTicks As Integer
        Public NumActiveTicks As Integer
        Public X() As Double
    End Structure

End Module
End Namespace

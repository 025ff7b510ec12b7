Namespace Charting
Partial Module CurveFit

    ''' <summary>
    ''' One observation of a fitted curve: its raw and transformed X and Y, its count (weight),
    ''' its residuals in transformed and raw units, its predicted value and its data row.
    ''' </summary>
    <Serializable()> _
    Public Structure CFDataType
        Implements ICloneable
        Public XRaw As Double
        Public YRaw As Double
        Public XTran As Double
        Public YTran As Double
        Public Cnt As Double
        Public ResidTran As Double
        Public ResidRaw As Double
        Public PredVal As Double
        Public Row As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Every field is a value, so the copy is complete.
            Return DirectCast(MemberwiseClone(), CFDataType)
        End Function
    End Structure

    ''' <summary>
    ''' A prediction at one X: the observed Y, the fitted value, its residual and its limits.
    ''' </summary>
    Public Structure PredValueType
        Public Y As Double
        Public Yhat As Double
        Public Resid As Double
        Public LCL As Double
        Public UCL As Double
    End Structure

    ''' <summary>
    ''' One point of a plotted curve: X and the function value in raw and transformed units,
    ''' its confidence (LCL, UCL) and prediction (LPL, UPL) limits, and one prediction per group
    ''' in P_V.
    ''' </summary>
    Public Structure FuncDataType
        Public XVal As Double
        Public XTran As Double
        Public FVal As Double
        Public YRaw As Double
        Public YTran As Double
        Public LCL As Double
        Public UCL As Double
        Public LPL As Double
        Public UPL As Double
        Public P_V() As PredValueType
        ' A point of a confidence ellipse: its X and the Y of the ellipse there (ChartHelpers.BuildEllipseCurve).
        Public XAlt As Double
        Public Ellipse As Double

        Public Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Structure

    ''' <summary>
    ''' One token of a parsed model formula: its kind (Type) and its number, parameter or
    ''' operator index (Value).
    ''' </summary>
    <Serializable()> _
    Public Structure CFParmType
        Implements ICloneable
        Public Type As Integer
        Public Value As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), CFParmType)
        End Function
    End Structure

    ''' <summary>
    ''' An operator the formula parser knows: its text, the length of that text and its
    ''' precedence.
    ''' </summary>
    Public Structure FormulaOperator
        Public Symbol As String
        Public SymbolLength As Integer
        Public Precedence As Integer
    End Structure

    ''' <summary>
    ''' A range on a report axis: its bounds, floor and ceiling, span, step and delta; the
    ''' interval ranges add their limits, standard error and degrees of freedom.
    ''' </summary>
    Public Structure RulerOptions
        Public LowerBound As Double
        Public UpperBound As Double
        Public Floor As Double
        Public Ceiling As Double
        Public Span As Double
        Public RangeDelta As Double
        Public Increment As Double
        Public Lower As Double
        Public Upper As Double
        Public LowerLimit As Double
        Public UpperLimit As Double
        Public StandardError As Double
        Public DegreesOfFreedom As Double
    End Structure

    ''' <summary>
    ''' One row of a two-period comparison: its group and variable, the values of the two
    ''' periods (modelHeader, modelFooter), their difference and total, and the observed and
    ''' predicted values.
    ''' </summary>
    Public Structure DataPoint
        Public Group As Integer
        Public Cells As Integer
        Public obsIndex As Integer
        Public Variable As String
        Public modelHeader As Double
        Public modelFooter As Double
        Public Difference As Double
        Public Total As Double
        Public Value1 As Double
        Public Value2 As Double
        Public Observed As Double
        Public Predicted As Double
        Public AvgBrain As Double
        Public StDevMri As Double
    End Structure

End Module
End Namespace

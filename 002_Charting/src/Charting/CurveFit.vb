Namespace Charting
Partial Module CurveFit

    ''' <summary>
    ''' One observation of a fitted curve: its raw and transformed X and Y, its count (weight),
    ''' its residual in transformed units and its data row.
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

End Module
End Namespace

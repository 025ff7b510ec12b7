Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>
    ''' Small numeric helpers: minimum and maximum, swapping, range tracking, reading numbers from
    ''' cells and settings, and a few elementary functions. -1.7E+308 is the missing-value marker.
    ''' </summary>
    Partial Module MathHelper

        Private Const Missing As Double = -1.7E+308

#Region "Minimum and maximum"

        ''' <summary>The larger of two values.</summary>
        Public Function Larger(ByVal a As Double, ByVal b As Double) As Double
            If a > b Then Return a Else Return b
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function Min(ByVal a As Double, ByVal b As Double) As Double
            If a < b Then Return a Else Return b
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function MinValue(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function Minimum(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function MinReal(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two integers.</summary>
        Public Function MinInt(ByVal a As Integer, ByVal b As Integer) As Integer
            If a < b Then Return a Else Return b
        End Function

#End Region

#Region "Swapping and ranges"

        ''' <summary>Exchanges two values.</summary>
        Public Sub Swap(Of T)(ByRef a As T, ByRef b As T)
            Dim hold As T = a
            a = b
            b = hold
        End Sub

        ''' <summary>Exchanges two doubles.</summary>
        Public Sub SwapDoubles(ByRef a As Double, ByRef b As Double)
            Swap(a, b)
        End Sub

        ''' <summary>Exchanges two doubles.</summary>
        Public Sub SwapValues(ByRef a As Double, ByRef b As Double)
            Swap(a, b)
        End Sub

        ''' <summary>Exchanges two doubles; callers use it to put a lower and upper limit in order.</summary>
        Public Sub OrderLimits(ByRef a As Double, ByRef b As Double)
            Swap(a, b)
        End Sub

        ''' <summary>Exchanges two integers.</summary>
        Public Sub SwapIntegers(ByRef a As Integer, ByRef b As Integer)
            Swap(a, b)
        End Sub

        ''' <summary>Exchanges two flags.</summary>
        Public Sub SwapFlags(ByRef a As Integer, ByRef b As Integer)
            Swap(a, b)
        End Sub

        ''' <summary>
        ''' Widens [low, high] to take in value. A missing value is skipped; a bound still at the
        ''' missing marker takes the value.
        ''' </summary>
        Public Sub UpdateRange(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            If value = Missing Then Return
            If low = Missing OrElse value < low Then low = value
            If high = Missing OrElse value > high Then high = value
        End Sub

        ''' <summary>Widens [low, high] to take in value (same as UpdateRange).</summary>
        Public Sub UpdateLimits(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in value (same as UpdateRange).</summary>
        Public Sub LimitValue(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

#End Region

#Region "Reading numbers"

        ''' <summary>The number a cell or setting value holds; text gives its leading number, empty gives 0.</summary>
        Public Function ReadDouble(ByVal value As Object) As Double
            If value Is Nothing OrElse IsDBNull(value) Then Return 0
            If TypeOf value Is String Then
                Dim text As String = CStr(value).Trim()
                If text.Length = 0 Then Return 0
                Dim number As Double
                If Double.TryParse(text, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, number) Then Return number
                Return Val(text)
            End If
            If TypeOf value Is Boolean Then Return If(CBool(value), -1.0, 0.0)
            If TypeOf value Is Date Then Return CDate(value).ToOADate()
            Return CDbl(value)
        End Function

        ''' <summary>The leading number of a text (as Val reads it); empty text gives 0.</summary>
        Public Function ParseIntegerPart(ByVal value As Object) As Double
            If value Is Nothing OrElse IsDBNull(value) Then Return 0
            Return Val(CStr(value))
        End Function

#End Region

#Region "Arithmetic and elementary functions"

        ''' <summary>a + b, with a result within rounding error of zero returned as exactly 0.</summary>
        Public Function SafeAdd(ByVal a As Double, ByVal b As Double) As Double
            Dim sum As Double = a + b
            If Math.Abs(sum) <= 0.000000000001 * Math.Max(Math.Abs(a), Math.Abs(b)) Then Return 0
            Return sum
        End Function

        ''' <summary>value moved by offset; a missing value stays missing.</summary>
        Public Function Shift(ByVal value As Double, ByVal offset As Double) As Double
            If value = Missing Then Return Missing
            Return value + offset
        End Function

        ''' <summary>x raised to the power p; a result that is not a number gives the missing marker.</summary>
        Public Function Power(ByVal x As Double, ByVal p As Double) As Double
            Dim result As Double = Math.Pow(x, p)
            If Double.IsNaN(result) OrElse Double.IsInfinity(result) Then Return Missing
            Return result
        End Function

        ''' <summary>Natural log of a positive value; zero or less gives the missing marker.</summary>
        Public Function SafeLog(ByVal x As Double) As Double
            If x > 0 Then Return Math.Log(x)
            Return Missing
        End Function

        ''' <summary>Base-10 log of a positive value; zero or less gives the missing marker.</summary>
        Public Function Log10(ByVal x As Double) As Double
            If x > 0 Then Return Math.Log10(x)
            Return Missing
        End Function

        ''' <summary>Base-10 log of a positive value (same as Log10).</summary>
        Public Function Log10Value(ByVal x As Double) As Double
            Return Log10(x)
        End Function

        ''' <summary>ln Γ(x).</summary>
        Public Function LogGamma(ByVal x As Double) As Double
            Return MathHelper2.LogGamma(x)
        End Function

        ''' <summary>ln Γ(x).</summary>
        Public Function LnGamma(ByVal x As Double) As Double
            Return MathHelper2.LogGamma(x)
        End Function

        ''' <summary>Arcsine in radians; outside [-1, 1] gives the missing marker.</summary>
        Public Function ArcSin(ByVal x As Double) As Double
            If x < -1 OrElse x > 1 Then Return Missing
            Return Math.Asin(x)
        End Function

        ''' <summary>The angular (arcsine square root) transform of a proportion in [0, 1].</summary>
        Public Function AngularTransform(ByVal p As Double) As Double
            If p < 0 OrElse p > 1 Then Return Missing
            Return Math.Asin(Math.Sqrt(p))
        End Function

        ''' <summary>True when n is odd.</summary>
        Public Function IsOdd(ByVal n As Long) As Boolean
            Return (n Mod 2) <> 0
        End Function

        ''' <summary>x rounded to the nearest integer (halves away from zero).</summary>
        Public Function RoundInt(ByVal x As Double) As Integer
            Return CInt(Math.Round(x, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>
        ''' Normal distribution functions by kind: 1 density, 2 ln of the lower tail, 3 lower tail,
        ''' 4 ln of the upper tail, 5 upper tail, 6 quantile.
        ''' </summary>
        Public Function NormalFunction(ByVal kind As Integer, ByVal x As Double) As Double
            Dim p As Double
            Select Case kind
                Case 1
                    Return MathHelper2.NormalDensity(x)
                Case 2
                    p = MathHelper2.NormalCdf(x)
                    If p > 0 Then Return Math.Log(p) Else Return Missing
                Case 3
                    Return MathHelper2.NormalCdf(x)
                Case 4
                    p = MathHelper2.NormalCdf(-x)
                    If p > 0 Then Return Math.Log(p) Else Return Missing
                Case 5
                    Return MathHelper2.NormalCdf(-x)
                Case 6
                    If x <= 0 OrElse x >= 1 Then Return Missing
                    Return MathHelper2.InverseNormal(x)
                Case Else
                    Return Missing
            End Select
        End Function

        ''' <summary>Correlation transforms by kind: 3 turns a Fisher z back into r = tanh(z).</summary>
        Public Function TransformValue(ByVal kind As Integer, ByVal x As Double) As Double
            Select Case kind
                Case 3
                    Return Math.Tanh(x)
                Case Else
                    Return x
            End Select
        End Function

#End Region

#Region "More minimum, maximum, swap and range forms"

        ''' <summary>The larger of two values.</summary>
        Public Function Max(ByVal a As Double, ByVal b As Double) As Double
            Return Larger(a, b)
        End Function

        ''' <summary>The larger of two values.</summary>
        Public Function MaxValue(ByVal a As Double, ByVal b As Double) As Double
            Return Larger(a, b)
        End Function

        ''' <summary>The larger of two integers.</summary>
        Public Function MaxInt(ByVal a As Integer, ByVal b As Integer) As Integer
            If a > b Then Return a Else Return b
        End Function

        ''' <summary>The smaller of two integers.</summary>
        Public Function MinInteger(ByVal a As Integer, ByVal b As Integer) As Integer
            Return MinInt(a, b)
        End Function

        ''' <summary>The smaller of two integers.</summary>
        Public Function MinOf(ByVal a As Integer, ByVal b As Integer) As Integer
            Return MinInt(a, b)
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function MinNum(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function MinPlot(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function Smaller(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function fmin(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function ClipCX(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two values: a value held by the user, kept inside the data's bound.</summary>
        Public Function ScaleMaxValue(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>The smaller of two values.</summary>
        Public Function ScaleValueLow(ByVal a As Double, ByVal b As Double) As Double
            Return Min(a, b)
        End Function

        ''' <summary>A count held to at most limit.</summary>
        Public Function BoundValue(ByVal count As Integer, ByVal limit As Integer) As Integer
            Return MinInt(count, limit)
        End Function

        ''' <summary>The smallest of two or three values.</summary>
        Public Function GetMinimum(ByVal a As Double, ByVal b As Double, Optional ByVal c As Double = Double.MaxValue) As Double
            Return Min(Min(a, b), c)
        End Function

        ''' <summary>Exchanges two values.</summary>
        Public Sub Exchange(ByRef a As Double, ByRef b As Double)
            Swap(a, b)
        End Sub

        ''' <summary>Exchanges two doubles.</summary>
        Public Sub FD_Swap(ByRef a As Double, ByRef b As Double)
            Swap(a, b)
        End Sub

        ''' <summary>Exchanges two integers.</summary>
        Public Sub FI_Swap(ByRef a As Integer, ByRef b As Integer)
            Swap(a, b)
        End Sub

        ''' <summary>Exchanges two doubles.</summary>
        Public Sub Swap2Doubles(ByRef a As Double, ByRef b As Double)
            Swap(a, b)
        End Sub

        ''' <summary>Widens [low, high] to take in value (same as UpdateRange).</summary>
        Public Sub UpdateMinMax(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in value (same as UpdateRange).</summary>
        Public Sub TrackMinMax(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in value (same as UpdateRange).</summary>
        Public Sub FindXYMinMax(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub TrackExtremes(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub TrackLimitRange(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub MinMaxLimit(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub StrikeArrayMinMax(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub TestMaxMin(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub AdjustPrimaryLimit(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub CompareWithUSLLSL(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub ExpandRange(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub ExtendRange(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in a limit or specification value (same as UpdateRange).</summary>
        Public Sub GetDisplayMinMax(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

#End Region

#Region "More conversions and elementary functions"

        ''' <summary>value as a number when it is one, else fallback.</summary>
        Public Function ToDouble(ByVal value As Object, ByVal fallback As Double) As Double
            If value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return fallback
            Return CDbl(value)
        End Function

        ''' <summary>value as a number when it is one, else fallback (same as ToDouble).</summary>
        Public Function ToDoubleOrDefault(ByVal value As Object, ByVal fallback As Double) As Double
            Return ToDouble(value, fallback)
        End Function

        ''' <summary>value as a number when it is one, else fallback (same as ToDouble).</summary>
        Public Function ToDoubleValue(ByVal value As Object, ByVal fallback As Double) As Double
            Return ToDouble(value, fallback)
        End Function

        ''' <summary>value as a number when it is one, else fallback (same as ToDouble).</summary>
        Public Function ToValidDouble(ByVal value As Object, ByVal fallback As Double) As Double
            Return ToDouble(value, fallback)
        End Function

        ''' <summary>value as a number when it is one, else fallback (same as ToDouble).</summary>
        Public Function QCShowNum(ByVal value As Object, ByVal fallback As Double) As Double
            Return ToDouble(value, fallback)
        End Function

        ''' <summary>The leading number of a text (as Val reads it).</summary>
        Public Function ParseLeadingNumber(ByVal text As Object) As Double
            Return ParseIntegerPart(text)
        End Function

        ''' <summary>Natural log of a positive value; zero or less gives the missing marker.</summary>
        Public Function LogValue(ByVal x As Double) As Double
            Return SafeLog(x)
        End Function

        ''' <summary>Log of a positive x to the given base; zero or less gives the missing marker.</summary>
        Public Function Lgb(ByVal x As Double, ByVal logBase As Double) As Double
            If x <= 0 OrElse logBase <= 0 OrElse logBase = 1 Then Return Missing
            Return Math.Log(x) / Math.Log(logBase)
        End Function

        ''' <summary>A value on the base-10 log scale of an axis (same as Log10).</summary>
        Public Function ToLogScale(ByVal x As Double) As Double
            Return Log10(x)
        End Function

        ''' <summary>ln Γ(x).</summary>
        Public Function gamln(ByVal x As Double) As Double
            Return MathHelper2.LogGamma(x)
        End Function

        ''' <summary>Arccosine in radians; outside [-1, 1] gives the missing marker.</summary>
        Public Function ArcCos(ByVal x As Double) As Double
            If x < -1 OrElse x > 1 Then Return Missing
            Return Math.Acos(x)
        End Function

        ''' <summary>The angle of the point (x, y) in radians, from y and x as Math.Atan2 takes them.</summary>
        Public Function Atan2(ByVal y As Double, ByVal x As Double) As Double
            Return Math.Atan2(y, x)
        End Function

        ''' <summary>The angle of the point (x, y) in radians (same as Atan2).</summary>
        Public Function ArcTan2(ByVal y As Double, ByVal x As Double) As Double
            Return Math.Atan2(y, x)
        End Function

#End Region

#Region "Further forms"

        ''' <summary>a + b; a missing a stays missing (same as Shift).</summary>
        Public Function AddValues(ByVal a As Double, ByVal b As Double) As Double
            Return Shift(a, b)
        End Function

        ''' <summary>Widens [low, high] to take in value (same as UpdateRange).</summary>
        Public Sub MinMax(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>Widens [low, high] to take in value (same as UpdateRange).</summary>
        Public Sub Update(ByVal value As Double, ByRef low As Double, ByRef high As Double)
            UpdateRange(value, low, high)
        End Sub

        ''' <summary>An index 1, 2, ... wrapped into 1..size, so that colours repeat after size groups.</summary>
        Public Function WrapIndex(ByVal index As Integer, ByVal size As Integer) As Integer
            If size <= 0 Then Return index
            Return ((index - 1) Mod size + size) Mod size + 1
        End Function

        ''' <summary>The size of the number a cell holds (see ReadDouble).</summary>
        Public Function ReadPositiveDouble(ByVal value As Object) As Double
            Return Math.Abs(ReadDouble(value))
        End Function

        ''' <summary>Transforms by kind: 4 is the inverse hyperbolic sine, used to stabilize a mean resultant length.</summary>
        Public Function StabilizingTransform(ByVal kind As Integer, ByVal x As Double) As Double
            Select Case kind
                Case 4
                    Return Math.Log(x + Math.Sqrt(x * x + 1))
                Case Else
                    Return x
            End Select
        End Function

#End Region

#Region "Reading formula and cell arguments"

        ''' <summary>
        ''' Reads a number from a cell or argument: number gets its value and status 0, or 0 and
        ''' status 1 when the value is not a number.
        ''' </summary>
        Public Sub ReadNumberAndStatus(ByVal value As Object, ByRef number As Double, ByRef status As Integer)
            If value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso IsNumeric(value) Then
                number = CDbl(value)
                status = 0
            Else
                number = 0
                status = 1
            End If
        End Sub

        ''' <summary>The number a formula argument holds, or the missing marker when it holds none.</summary>
        Public Function VarToNum(ByVal value As Object) As Double
            If value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return Missing
            Return CDbl(value)
        End Function

#End Region

    End Module
End Namespace

Namespace Charting
Partial Module MathHelper
    ''' <summary>
    ''' a + b without the last binary digits that adding decimals leaves: rounded to 12 significant digits, so
    ''' 0.1 * 3 + 0 gives 0.3 and an axis tick prints as typed.
    ''' </summary>
    Public Function RoundSum(ByVal a As Double, ByVal b As Double) As Double
        Return RoundSignificant(a + b, 12)
    End Function

    ''' <summary>x rounded to 12 significant digits, counted in the given base (a log axis's base).</summary>
    Public Function RoundToBase(ByVal x As Double, ByVal base As Double) As Double
        If x = 0 Or base <= 1 Then Return x
        Dim unit As Double = base ^ (Math.Floor(Math.Log(Math.Abs(x)) / Math.Log(base)) - 11)
        Return Math.Round(x / unit) * unit
    End Function

    Private Function RoundSignificant(ByVal x As Double, ByVal digits As Integer) As Double
        If x = 0 Or Double.IsNaN(x) Or Double.IsInfinity(x) Then Return x
        Dim decimals As Integer = digits - CInt(Math.Ceiling(Math.Log10(Math.Abs(x))))
        If decimals < 0 Then
            Dim unit As Double = 10.0 ^ (-decimals)
            Return Math.Round(x / unit) * unit
        End If
        Return Math.Round(x, Math.Min(15, decimals))
    End Function

    ''' <summary>The base-10 logarithm of a positive x, rounded to the given number of decimals (at most 15).</summary>
    Public Function Log10Precise(ByVal x As Double, ByVal decimals As Double) As Double
        Return Math.Round(Math.Log10(x), CInt(Math.Max(0, Math.Min(15, decimals))))
    End Function
End Module
End Namespace

' Computes ratios and an angle from measurement inputs, returning results through ByRef
' parameters, and prefixes a code string by level before truncating it.
Option Strict Off
Option Explicit On

Namespace Charting
Module MeasurementHelpers
    Public Sub ComputeDerivedAngles(ByRef d As Double, ByRef e As Double, ByRef g As Double, ByRef i As Double, ByRef j As Double, ByRef m As Double, ByRef n As Double, ByRef o As Double, ByRef r As Double)

        ' Each division checks that its divisor is positive; zero or negative divisors yield 0.
        If j > 0 Then
            m = d * e / j
        Else
            m = 0
        End If

        Dim x As Double
        x = g * g
        If e > 0 Then
            n = x / e
        Else
            n = 0
        End If

        Dim y As Double
        Dim z As Double
        y = System.Math.Sqrt(n)
        ' The result is the arccosine of sqrt(n): n = 0.25 gives 0.5 and r = 60 degrees. When n is
        ' 1 or more, a small constant replaces 1 - n so the root stays defined.
        If n < 1 Then
            z = 1 - n
            y = -System.Math.Atan(y / System.Math.Sqrt(z)) + 1.570796326794895
        Else
            y = -System.Math.Atan(y / System.Math.Sqrt(9.999999999998899E-05)) + 1.570796326794895
        End If
        r = y * 360 / 6.28318530717958

        If i > 0 Then
            o = d * x / i
        Else
            o = 0
        End If

    End Sub
    Public Sub FormatCodePrefix(ByRef d As String, ByRef e As Integer)

        Select Case e
            Case 1, 2, 3
                d = ResourceStrings.GetString(819491) & d
            Case 4
                If Len(d) = 11 Then
                    d = ResourceStrings.GetString(819494) & d
                Else
                    d = ResourceStrings.GetString(819501) & d
                End If
            Case 5, 6, 7
                d = ResourceStrings.GetString(819506) & d
        End Select
        ' Keeps 5e - 4 characters, so e = 2 keeps 6; other levels skip the prefix but are still
        ' truncated.
        d = Left(d, e * 5 - 4)

    End Sub
End Module
End Namespace

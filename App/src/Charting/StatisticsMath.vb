' Computes a ratio into the ratio argument. Inputs up to 2 in magnitude use a power series and
' larger ones use a continued fraction; each is iterated until its changes fall within tolerance.
Option Strict Off
Option Explicit On

Imports System

Namespace Charting
Module StatisticsMath
    Public Sub ComputeMillsRatio(ByRef value As Double, ByRef ratio As Double, ByRef tolerance As Double)
        Dim erfc As Double
        Dim x, ax, y, z As Double
        Dim r As Double
        Dim n, p As Double
        Dim s As Double
        Dim t As Double
        Dim u As Double
        Dim pp As Double

        ratio = 0.0#
        If value < -10.0# Then Exit Sub

        ratio = 0.7978846

        ax = Math.Abs(value)

        If ax < 0.000001 Then Exit Sub

        s = 1.0#
        If value < 0.0# Then s = -1.0#

        If ax <= 2 Then
            t = 0.0#
            x = 1
            r = ax
            erfc = ax
            y = ax * ax
            ' Each pass multiplies the term by ax squared over the next odd number, so ax=1 gives
            ' terms 1, 1/3, 1/15, which are summed into r.
            Do
                x = x + 2
                t = r
                erfc = erfc * y / x
                r = r + erfc
            Loop While erfc > tolerance
            ratio = 1.0# / (1.2533141 * Math.Exp(0.5 * y) - s * r)
            Exit Sub
        End If

        x = 2
        p = ax
        t = ax
        y = ax * ax + 1
        n = ax * (y + 2)
        z = y + 1

        r = n / z

        ' r, t and erfc hold the latest three convergents n/z.
        Do
            x = x + 1.0#
            u = y
            y = n
            n = ax * y + x * u
            pp = p
            p = z
            z = ax * p + x * pp
            erfc = t
            t = r
            r = n / z
        Loop While r - erfc > tolerance Or r - t > tolerance

        ratio = r

        ' Negative inputs reuse the positive-side fraction r.
        If s < 0.0# Then
            ratio = r / (2.5066282 * Math.Exp(ax / 2 * ax) * r - 1)
        End If
    End Sub
End Module
End Namespace

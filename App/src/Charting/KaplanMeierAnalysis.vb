' Adds one term to the running sum e, chosen by mode d from a count g out of a total i.
Imports System.Math
Namespace Charting
Partial Module KaplanMeierAnalysis

    Public Sub AccumulateSeriesTerm(ByRef d As Integer, ByRef e As Double, ByRef g As Double, ByRef i As Double)
        ' When i is zero or negative, e is left unchanged, which also avoids dividing by zero.
        If i > 0 Then
            Select Case d
                Case 0
                    e = e + g / i / i
                Case 1
                    If i > 1 Then
                        ' Adds g(i-g)/i³; for example g=1 and i=4 give 3/64.
                        e = e + g / i * ((i - g) / i) / i
                    Else
                        e = e + g / i / i
                    End If
                Case Else
                    If i > 1 Then
                        ' Divides by i-1, so i must exceed 1; otherwise this falls back to g/i².
                        e = e + g / i * ((i - g) / (i - 1)) / i
                    Else
                        e = e + g / i / i
                    End If
            End Select
        End If
    End Sub

End Module
End Namespace

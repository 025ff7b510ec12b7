Namespace Charting
Module StabilityTests


    Public Sub CheckPolynomialStability(ByRef d As Integer, ByRef e() As Double, ByRef g As Integer)

        'DECLARACION DE VECTORES Y MATRICES DINAMICAS DE ACUERDO AL PARAMETRO DE ENTRADA
        Dim i(d) As Double
        Dim j(d) As Double
        Dim m, n, o As Integer
        Dim r, x As Double

        'SE INICIALIZA LA VARIABLE DE CONTROL DE ERRORES G.
        g = 0
        r = 0
        m = 1
        x = 0

        'SE INICIALIZA EL VECTOR I CON LOS COEFICIENTES DEL POLINOMIO
        For n = 0 To d
            i(n) = e(n)
            If n > 0 Then
                m = m * -1
                r = r + i(n)
                ' M ALTERNATES -1, +1, SO X = -I(1) + I(2) - I(3) ...
                x = x + (i(n) * m)
            Else : i(0) = -1
            End If
        Next n
        If r >= 1 Or x >= 1 Then g = 2 : Exit Sub

        If System.Math.Abs(e(d)) >= 1 Then
            g = 1
            Exit Sub
        End If

        ' WITH D BELOW 3 NO REDUCTION PASS RUNS.
        For o = d - 1 To 2 Step -1
            For n = 0 To o
                ' EACH PASS YIELDS O + 1 TERMS, ONE FEWER THAN BEFORE.
                j(n) = (i(0) * i(n)) - (i(o + 1) * i(o - n + 1))
            Next n
            ' G = 3 WHEN THE REDUCED FIRST TERM DOES NOT STRICTLY EXCEED THE LAST IN MAGNITUDE.
            If System.Math.Abs(j(0)) <= System.Math.Abs(j(o)) Then g = 3 : Exit Sub

            For n = 0 To o
                i(n) = j(n)
            Next n
        Next o


    End Sub

End Module
End Namespace

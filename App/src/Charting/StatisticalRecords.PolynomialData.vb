Namespace Charting
Partial Module StatisticalRecords

    ''' <summary>
    ''' A least-squares polynomial of order PolyOrder fitted to NumFits points; Coefficients(0..PolyOrder)
    ''' receives the coefficients.
    ''' </summary>
    Public Structure PolynomialData
        Dim PolyOrder As Integer
        Dim NumFits As Integer
        Dim Coefficients() As Double
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module AgreementStatistics

    ''' <summary>
    ''' ln C(first + second, first): the log of the number of ways to choose first items out of
    ''' first + second. The 2 x 2 exact test combines three of these into the hypergeometric
    ''' probability of a table.
    ''' </summary>
    Public Sub LogBinomialCoefficient(ByVal first As Double, ByVal second As Double, ByRef result As Double)
        result = TableUtil.LogChoose(first + second, first)
    End Sub

End Module
End Namespace

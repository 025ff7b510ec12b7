Namespace Charting
    Partial Module MathHelper

        ''' <summary>The value a cell's text stands for: a number as Double, any other text as it is.</summary>
        Public Function GetExpressionValue(ByVal text As String) As Object
            If IsNumeric(text) Then Return CDbl(text)
            Return text
        End Function

    End Module
End Namespace

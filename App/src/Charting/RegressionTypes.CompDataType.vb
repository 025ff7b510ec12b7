Namespace Charting
Partial Module RegressionTypes

    ''' <summary>
    ''' One complete row of the comparable data: its variable values X (1-based, index 0 unused).
    ''' </summary>
    Public Structure CompDataType
        Public X() As Double
    End Structure

End Module
End Namespace

Public Module ParameterParser

    ''' <summary>
    ''' One step of the startup done: lets the waiting window messages run, so the splash screen
    ''' keeps painting between the slower steps.
    ''' </summary>
    Public Sub Advance()
        Application.DoEvents()
    End Sub

    ''' <summary>RangeParser's reading of a number entry, returning the count of values.</summary>
    Public Function VerifyAndConvertToValues(ByVal text As String, ByVal maximum As Double, ByVal minimum As Double, ByRef values() As Double, ByVal mode1 As Integer, ByVal mode2 As Integer, ByRef errorMsg As String, ByVal unit As String, ByVal integersOnly As Boolean) As Integer
        Return RangeParser.ConvertEntry(text, maximum, minimum, values, errorMsg, integersOnly)
    End Function

End Module

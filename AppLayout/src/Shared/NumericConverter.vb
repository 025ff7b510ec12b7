''' <summary>
''' Number parsing and small numeric helpers. Text is read with the decimal separator of the
''' current culture as well as the period, so entries typed on any locale read the same.
''' </summary>
Public Module NumericConverter

    ''' <summary>The number at the start of text (as Val does); 0 for empty or non-numeric text.</summary>
    Public Function ParseNumber(ByVal text As Object) As Double
        If text Is Nothing OrElse IsDBNull(text) Then Return 0
        If TypeOf text Is Double OrElse TypeOf text Is Integer OrElse TypeOf text Is Single OrElse TypeOf text Is Short OrElse TypeOf text Is Long OrElse TypeOf text Is Decimal Then Return CDbl(text)
        Dim s As String = Trim(CStr(text))
        Dim sep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If sep <> "." Then s = s.Replace(sep, ".")
        Return Val(s)
    End Function

    Public Function ParseDouble(ByVal text As Object) As Double
        Return ParseNumber(text)
    End Function

    Public Function ToDouble(ByVal text As Object) As Double
        Return ParseNumber(text)
    End Function

    ''' <summary>
    ''' Reads text as a number: value gets the number and errorFlag 0, or, when the text
    ''' is not a number, value 0 and errorFlag 1.
    ''' </summary>
    Public Sub TryParseValue(ByVal text As Object, ByRef value As Double, ByRef errorFlag As Integer)
        Dim s As String = If(text Is Nothing, "", Trim(CStr(text)))
        Dim result As Double
        If Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, result) OrElse
           Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, result) Then
            value = result
            errorFlag = 0
        Else
            value = 0
            errorFlag = 1
        End If
    End Sub

    Public Sub ToNumber(ByVal text As Object, ByRef value As Double, ByRef errorFlag As Integer)
        TryParseValue(text, value, errorFlag)
    End Sub

    ''' <summary>Rounds to the nearest whole number, halves away from zero.</summary>
    Public Function RoundValue(ByVal value As Double) As Double
        Return Math.Round(value, MidpointRounding.AwayFromZero)
    End Function

    Public Function MinOf(ByVal a As Double, ByVal b As Double) As Double
        Return Math.Min(a, b)
    End Function

    Public Function Maximum(ByVal a As Double, ByVal b As Double) As Double
        Return Math.Max(a, b)
    End Function

    ''' <summary>The width a heading asks for, capped at the limit.</summary>
    Public Function CapAt(ByVal value As Integer, ByVal limit As Integer) As Integer
        Return Math.Min(value, limit)
    End Function

    Public Sub Swap(ByRef a As Double, ByRef b As Double)
        Dim t As Double = a
        a = b
        b = t
    End Sub

End Module

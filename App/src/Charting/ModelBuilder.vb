Namespace Charting
Partial Module ModelBuilder

    ''' <summary>
    ''' Reads the factor list of spec as ParserHelpers.LoadFactors does, then checks it: a list that
    ''' is not blank but names no variable of the data gives a message as ParseIndexList gives for
    ''' an unknown name (the text quoted), returned when silent, else raised as error 33000.
    ''' </summary>
    Public Sub CheckVar(ByRef spec As Object, ByRef mode As Integer, ByRef defaultType As Integer, ByRef factorCount As Integer, ByRef factors() As StatisticalTypes.FactorType, Optional ByVal silent As Boolean = False, Optional ByRef message As String = "")
        Dim text As String = CStr(spec)
        message = ""
        ParserHelpers.LoadFactors(text, mode, defaultType, factorCount, factors)
        If factorCount = 0 And Not ButtonFactory.IsBlank(text) Then
            message = FormatHelpers.FU_QuoteText(Trim(text), False) & StringTable2.GetText(1062935)
            If silent Then Exit Sub
            Err.Description = message : Err.Raise(33000)
        End If
    End Sub

End Module
End Namespace

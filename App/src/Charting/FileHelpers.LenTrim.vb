Namespace Charting
Partial Module FileHelpers

    ''' <summary>The length of text without its outer blanks (0 for Nothing).</summary>
    Public Function LenTrim(ByVal text As String) As Integer
        Return Len(Trim(text))
    End Function

End Module
End Namespace

Namespace Charting
Partial Module MacroRecorder

    ''' <summary>A recorded item's text as entered: the quote marks kept around a text value taken off.</summary>
    Public Function ResolveText(ByVal text As String) As String
        Return FormatHelpers.GeneralUnTic(text, False)
    End Function

End Module
End Namespace

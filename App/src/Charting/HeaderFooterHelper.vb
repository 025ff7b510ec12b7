Namespace Charting
''' <summary>
''' Reads a print header or footer as the page setup's header/footer lists show it: no header and the
''' program's own header and footer (ExportHelpers.ApplyDefaultPrintSettings) are entries of the lists;
''' any other text is a custom one, which PrintSheetWithPreview gives its prefix.
''' </summary>
Public Class HeaderFooterHelper

    ''' <summary>The list entry of a header or footer: the text itself when it is one of the listed ones, else the custom entry.</summary>
    Public Function TranslateHeaderFootertoCB(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return ""
        If text = StringTable2.GetText(303897) OrElse text = StringTable2.GetText(304019) Then Return text
        Return StringTable2.GetText(63822)
    End Function

End Class
End Namespace

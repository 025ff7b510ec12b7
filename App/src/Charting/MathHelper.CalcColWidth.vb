Namespace Charting
Partial Module MathHelper
    ''' <summary>
    ''' A column width taken over from another sheet, kept at most maxWidth: a data window column
    ''' of 300 shown where the limit is 200 gets 200; a narrower one keeps its width.
    ''' </summary>
    Public Function CalcColWidth(ByVal width As Integer, ByVal maxWidth As Integer) As Integer
        If width > maxWidth Then Return maxWidth
        Return width
    End Function
End Module
End Namespace

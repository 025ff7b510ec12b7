Namespace Charting
Partial Module ChartStructures
    ''' <summary>One text symbol table: the character codes Code(0) to Code(N), drawn in FixedFontName when it is set.</summary>
    Public Structure TextSymbolDetailStructure
        Public N As Integer
        Public Code() As Integer
        Public FixedFontName As String
    End Structure
End Module
End Namespace

Namespace Charting
Partial Module ChartStructures
    ''' <summary>The vertical alignment of a text line's layout (TextLineStructure.VertAlign); 0 is none.</summary>
    Public Enum LabelVerticalAlignmentConstants
        cLabLayOptVertAlign0 = 0
    End Enum
End Module
End Namespace

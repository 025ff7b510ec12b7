Namespace Charting
Partial Module ReportPrinter
    ''' <summary>
    ''' The style of a piece of report text.
    ''' </summary>
    Public Enum SegmentKind
        Plain = 0
        Heading = 1
        Subheading = 2
    End Enum
End Module
End Namespace

Namespace Charting
Partial Module ReportSettings
    ''' <summary>The file the data window has open: its name parts, type and import settings.</summary>
    Public ReportLayout As ImportSettings.FileInfoType
End Module
End Namespace

''' <summary>Chart formats of the report pages.</summary>
Module ChartFormat

    ''' <summary>Format of a report page's chart (ReportModule.ReportPage.Format); no value is named yet.</summary>
    Public Enum Style
        NotSet = 0
    End Enum

End Module

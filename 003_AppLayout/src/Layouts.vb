''' <summary>Types of the report and page layouts.</summary>
Module Layouts

    ''' <summary>
    ''' Page kinds of LabelLayout.LoadEntryValues. Footer, RTR1, ER2, BEGBAL, ETR1 and LTR1 get the
    ''' one-combo option row, Header and TR2 the three-combo one; the other kinds add no row.
    ''' </summary>
    Public Enum PageKinds
        Footer = 0
        Header
        Warning
        ScreenIds
        GroupScreens
        RTR1
        TR2
        ER2
        BEGBAL
        ETR1
        LTR1
        Body
        Primary
        Summary
        MasterPeriodID
        MasterITPeriodID
    End Enum

    ''' <summary>Report style as read from the settings file (a number).</summary>
    Public Enum ReportStyleType
        NotSet = 0
    End Enum

    Public Class SeriesStyleType
    End Class

    Public Class BorderType
    End Class

    Public Class ReportTableType
    End Class

    Public Class PaletteType
    End Class

    Public Class ImageCacheType
    End Class

End Module

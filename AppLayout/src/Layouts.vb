''' <summary>Types of the report and page layouts.</summary>
Module Layouts

    ''' <summary>
    ''' Page kinds of LabelLayout.LoadEntryValues, in the order of their first label ids (3732 to
    ''' 3746). Footer, RTR1, ER2, BEGBAL, ETR1 and LTR1 get the one-combo option row, Header and TR2
    ''' the three-combo one. Warning, ScreenIds and GroupScreens are names the layouts use for kinds
    ''' of the one-combo row: their callers fill the scope slots 102, 104 and 107 of that row. The
    ''' kinds from Body on add no row.
    ''' </summary>
    Public Enum PageKinds
        Footer = 0
        Header = 1
        RTR1 = 2
        TR2 = 3
        ER2 = 4
        BEGBAL = 5
        ETR1 = 6
        LTR1 = 7
        Warning = RTR1
        ScreenIds = ER2
        GroupScreens = BEGBAL
        Body = 8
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

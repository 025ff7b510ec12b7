Namespace Charting
Partial Friend NotInheritable Class FitReportWriter2

    ''' <summary>The kind of fit (CFitType.Id) the report titles are chosen by, as the values
    ''' 0 and 1 that FitReportWriter's reports select them with.</summary>
    Private Enum ITY
        LR = 0
        PC = 1
    End Enum

End Class
End Namespace

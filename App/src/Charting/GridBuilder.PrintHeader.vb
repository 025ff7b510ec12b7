Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    ''' <summary>
    ''' Starts the heading block of the step table in RunDesignCheck (before its first row and again
    ''' after every MaxCount rows). The column titles and ruler of this table are named in no file,
    ''' so this only opens the heading (new page when due) and places the rows under it, as
    ''' WriteReportRows does for the subject table.
    ''' </summary>
    Private Sub PrintHeader()

        ReportPrinter.PrintReport(PageType)
        ReportPrinter.SetPosition(PageType, 1, 1)
        ReportPrinter.SetPosition(PageType, 0, 0)

    End Sub

End Class
End Namespace

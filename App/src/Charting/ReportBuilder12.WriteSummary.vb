Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' The "Data Summary" WriteReportSections writes first, before any section: the report's page title.
    ''' No other step sets it, and every section's heading (ReportPrinter.PrintReport) prints it.
    ''' The title is message 1, as in the other reports; the line under it names the response,
    ''' the last of the variables read (_slotVarNumbers(_slotCount) is the dependent).
    ''' </summary>
    Private Sub WriteSummary()
        ReportBlock.PageTitle.Title = _messageTexts(1)
        ReportBlock.PageTitle.Line1b = TextArray07(_slotCount)
    End Sub

End Class
End Namespace

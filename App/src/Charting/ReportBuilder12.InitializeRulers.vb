Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' The report's rulers 1 to 13, which the report steps apply; no fragment sets their tab stops
    ''' (only WriteTitleRows sets ruler 13's), so the tables keep the document's default tabs.
    ''' </summary>
    Private Sub InitializeRulers()
        ReDim _rulers(13)
    End Sub

End Class
End Namespace
